Namespace WELNONO
Partial Public Class UL_MiscTrans_Add_BPVSO
    Inherits System.Web.UI.Page

    '''<summary>
    '''Xml2 control.
    '''</summary>
    Protected WithEvents Xml2 As Global.System.Web.UI.WebControls.Xml

    '''<summary>
    '''msgvalue control.
    '''</summary>
    Protected WithEvents msgvalue As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnGHUHidden control.
    '''</summary>
    Protected WithEvents btnGHUHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''HDNCommon control.
    '''</summary>
    Protected WithEvents HDNCommon As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnPageQryStrVal control.
    '''</summary>
    Protected WithEvents HdnPageQryStrVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnScrType control.
    '''</summary>
    Protected WithEvents HdnScrType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnErrMsgvalue control.
    '''</summary>
    Protected WithEvents HdnErrMsgvalue As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btnHdnErrMsg control.
    '''</summary>
    Protected WithEvents btnHdnErrMsg As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtGetIt control.
    '''</summary>
    Protected WithEvents txtGetIt As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''btnToolHidden control.
    '''</summary>
    Protected WithEvents btnToolHidden As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''ToolTxt control.
    '''</summary>
    Protected WithEvents ToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''PrevToolTxt control.
    '''</summary>
    Protected WithEvents PrevToolTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnErrMsgTxt control.
    '''</summary>
    Protected WithEvents HdnErrMsgTxt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnMenuID control.
    '''</summary>
    Protected WithEvents HdnMenuID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnScreenID control.
    '''</summary>
    Protected WithEvents HdnScreenID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Hdnxml control.
    '''</summary>
    Protected WithEvents Hdnxml As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdndt control.
    '''</summary>
    Protected WithEvents hdndt As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''LBLCmpName control.
    '''</summary>
    Protected WithEvents LBLCmpName As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tdMenuPath control.
    '''</summary>
    Protected WithEvents tdMenuPath As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdBankName control.
    '''</summary>
    Protected WithEvents tdBankName As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdPrdDesc control.
    '''</summary>
    Protected WithEvents tdPrdDesc As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tdBusDt control.
    '''</summary>
    Protected WithEvents tdBusDt As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbModifiedBy control.
    '''</summary>
    Protected WithEvents sbModifiedBy As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbModifiedDate control.
    '''</summary>
    Protected WithEvents sbModifiedDate As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbRecStatus control.
    '''</summary>
    Protected WithEvents sbRecStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbRecModifiedStatus control.
    '''</summary>
    Protected WithEvents sbRecModifiedStatus As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbUsrPnl control.
    '''</summary>
    Protected WithEvents sbUsrPnl As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbDatePnl control.
    '''</summary>
    Protected WithEvents sbDatePnl As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbOprTag control.
    '''</summary>
    Protected WithEvents sbOprTag As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''sbProcess control.
    '''</summary>
    Protected WithEvents sbProcess As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''HdnStrTag control.
    '''</summary>
    Protected WithEvents HdnStrTag As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDN_HDU_PK_ID control.
    '''</summary>
    Protected WithEvents HDN_HDU_PK_ID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HdnDynTlBrChange control.
    '''</summary>
    Protected WithEvents HdnDynTlBrChange As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDN_URL control.
    '''</summary>
    Protected WithEvents HDN_URL As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNDisableAll control.
    '''</summary>
    Protected WithEvents HDNDisableAll As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''TTNDAcctlsas control.
    '''</summary>
    Protected WithEvents TTNDAcctlsas As Global.TTtext.FRW.TTtext

    '''<summary>
    '''hdnGrdRecStatus control.
    '''</summary>
    Protected WithEvents hdnGrdRecStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btnAddToGRDTranDet control.
    '''</summary>
    Protected WithEvents btnAddToGRDTranDet As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''CBOTxnCyID control.
    '''</summary>
    Protected WithEvents CBOTxnCyID As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CBOTxnType control.
    '''</summary>
    Protected WithEvents CBOTxnType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''CHKIsRvrsl control.
    '''</summary>
    Protected WithEvents CHKIsRvrsl As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''DTXTAcctID control.
    '''</summary>
    Protected WithEvents DTXTAcctID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DTXTBrID control.
    '''</summary>
    Protected WithEvents DTXTBrID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DTXTGlHeadID control.
    '''</summary>
    Protected WithEvents DTXTGlHeadID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DTXTPrdID control.
    '''</summary>
    Protected WithEvents DTXTPrdID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''GRDTranDet control.
    '''</summary>
    Protected WithEvents GRDTranDet As Global.WELNONOFRW.FRW.TTTableControl.Grid

    '''<summary>
    '''HDNBOID control.
    '''</summary>
    Protected WithEvents HDNBOID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNIBTNo control.
    '''</summary>
    Protected WithEvents HDNIBTNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNInsGrpID control.
    '''</summary>
    Protected WithEvents HDNInsGrpID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNOprBrID control.
    '''</summary>
    Protected WithEvents HDNOprBrID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNOptnID control.
    '''</summary>
    Protected WithEvents HDNOptnID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNOptnType control.
    '''</summary>
    Protected WithEvents HDNOptnType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNOptnTypeID control.
    '''</summary>
    Protected WithEvents HDNOptnTypeID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNTxnIDHdr control.
    '''</summary>
    Protected WithEvents HDNTxnIDHdr As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''HDNTxnInsGrpSlNo control.
    '''</summary>
    Protected WithEvents HDNTxnInsGrpSlNo As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''LBLBusnDt control.
    '''</summary>
    Protected WithEvents LBLBusnDt As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''LCBOTxnCyID control.
    '''</summary>
    Protected WithEvents LCBOTxnCyID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LCBOTxnType control.
    '''</summary>
    Protected WithEvents LCBOTxnType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LCHKIsRvrsl control.
    '''</summary>
    Protected WithEvents LCHKIsRvrsl As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LLBLBusnDt control.
    '''</summary>
    Protected WithEvents LLBLBusnDt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LMULNarration control.
    '''</summary>
    Protected WithEvents LMULNarration As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTTDValueDt_TEXT control.
    '''</summary>
    Protected WithEvents LTTDValueDt_TEXT As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTTNCrAmt control.
    '''</summary>
    Protected WithEvents LTTNCrAmt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTTNDrAmt control.
    '''</summary>
    Protected WithEvents LTTNDrAmt As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTAcctID control.
    '''</summary>
    Protected WithEvents LTXTAcctID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTBrID control.
    '''</summary>
    Protected WithEvents LTXTBrID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTFASTxnID control.
    '''</summary>
    Protected WithEvents LTXTFASTxnID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTGlHeadID control.
    '''</summary>
    Protected WithEvents LTXTGlHeadID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''LTXTPrdID control.
    '''</summary>
    Protected WithEvents LTXTPrdID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''MULNarration control.
    '''</summary>
    Protected WithEvents MULNarration As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TTDValueDt control.
    '''</summary>
    Protected WithEvents TTDValueDt As Global.TTDateWeb.TTControl.TTDateWeb

    '''<summary>
    '''TTFTXTAcctID control.
    '''</summary>
    Protected WithEvents TTFTXTAcctID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTBrID control.
    '''</summary>
    Protected WithEvents TTFTXTBrID As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TTFTXTFASTxnID control.
    '''</summary>
    Protected WithEvents TTFTXTFASTxnID As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
End Namespace
