<%@ Page Inherits="WELNONO.UL_ServiceTaxTxn" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td2" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="grd" Namespace="WELNONOFRW.FRW.TTTableControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="sel" Namespace="TTSelector" Assembly="WELNONO" %>
<html>
<head>
  <title>Service Tax Voucher</title>
  <link rel="stylesheet" href="/Includes/FAS.css" />
  <script type="text/javascript" src="/Includes/FAS.js"></script>
</head>
<body>
<form id="form1" runat="server">
<table class="hdr"><tr><td id="tdMenuPath" runat="server"></td><td id="tdBankName" runat="server"></td><td id="tdPrdDesc" runat="server"></td><td id="tdBusDt" runat="server"></td><td><asp:Label ID="LBLCmpName" runat="server" /></td></tr></table>
<h2><asp:Label ID="LTXTPGCaption" runat="server" Text="Miscellaneous Business Operation" /></h2>
<div id="divToolBar"></div>
<input type="text" id="txtGetIt" runat="server" />
<input type="button" id="btnGetIt" runat="server" value="GetIt" style="display:none" />
<input type="button" id="btnChildMnu" runat="server" value="ChildMnu" />
<input type="button" id="BtnParent" runat="server" value="Parent" />
<input type="button" id="BtnClose" runat="server" value="Close" />
<input type="button" id="BtnHome" runat="server" value="Home" />
<input type="button" id="BtnLogout" runat="server" value="Logout" />
<input type="button" id="BtnExit" runat="server" value="Exit" />
<input type="button" id="BtnHelp" runat="server" value="Help" />
<div id="divKeyF" runat="server"><table>
  <tr><td><asp:Label ID="LTXTFASTxnID" runat="server" Text="Transaction ID" /></td><td><tt:TTtext ID="TXTFASTxnID" runat="server" /> <input type="button" id="TTFTXTFASTxnID" runat="server" value="..." /></td><td><asp:Label ID="VTXTFASTxnID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LLBLBusnDt" runat="server" Text="Business Date" /></td><td><asp:TextBox ID="LBLBusnDt" runat="server" /></td><td><asp:Label ID="VLBLBusnDt" runat="server" /></td></tr>
</table></div>
<div id="divDet" runat="server"><table>
  <tr><td><asp:Label ID="LCBOTxnCyID" runat="server" Text="Currency ID" /></td><td><asp:DropDownList ID="CBOTxnCyID" runat="server" /></td><td><asp:Label ID="VCBOTxnCyID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOTxnType" runat="server" Text="Transaction Type" /></td><td><asp:DropDownList ID="CBOTxnType" runat="server" /></td><td><asp:Label ID="VCBOTxnType" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOGSTAppli" runat="server" /></td><td><asp:DropDownList ID="CBOGSTAppli" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTAcctID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTBrID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTGlHeadID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTPrdID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTAcctID1" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTBrID1" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTStCode" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTGlHeadID1" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTPrdID1" runat="server" /></td></tr>
  <tr><td></td><td><grd:Grid ID="GRDTranDet" runat="server" Columns="TxnType,TxnCyID,ValueDt,BrID,PrdID,GlHeadID,AcctID,DrAmt,CrAmt,Narration" Fields="CBOTxnType,CBOTxnCyID,TTDValueDt,TXTBrID,TXTPrdID,TXTGlHeadID,TXTAcctID,TTNDrAmt,TTNCrAmt,MULNarration" /> <input type="button" id="btnAddToGRDTranDet" runat="server" value="+" /></td><td><asp:Label ID="VGRDTranDet" runat="server" /></td></tr>
  <tr><td></td><td><asp:CheckBox ID="LTAXCheck" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="TXTLtaxGL" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="TXTLtaxGLamt" runat="server" /></td></tr>
  <tr><td></td><td><td2:TTDateWeb ID="TTDCHQDt" runat="server" /></td><td><asp:Label ID="VTTDCHQDt_TEXT" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTInFavour" runat="server" /></td><td><asp:TextBox ID="TXTInFavour" runat="server" /></td><td><asp:Label ID="VTXTInFavour" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNChquehAmt" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNChquehAmt0" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTAcctID" runat="server" Text="Account ID" /></td><td><tt:TTtext ID="TXTAcctID" runat="server" /> <input type="button" id="TTFTXTAcctID" runat="server" value="..." /></td><td><asp:Label ID="VTXTAcctID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTBrID" runat="server" Text="Branch ID" /></td><td><tt:TTtext ID="TXTBrID" runat="server" /> <input type="button" id="TTFTXTBrID" runat="server" value="..." /></td><td><asp:Label ID="VTXTBrID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTGlHeadID" runat="server" Text="GL Head ID" /></td><td><tt:TTtext ID="TXTGlHeadID" runat="server" /> <input type="button" id="TTFTXTGlHeadID" runat="server" value="..." /></td><td><asp:Label ID="VTXTGlHeadID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTPrdID" runat="server" Text="Product ID" /></td><td><tt:TTtext ID="TXTPrdID" runat="server" /> <input type="button" id="TTFTXTPrdID" runat="server" value="..." /></td><td><asp:Label ID="VTXTPrdID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LMULNarration" runat="server" Text="Narration" /></td><td><asp:TextBox ID="MULNarration" runat="server" TextMode="MultiLine" Rows="2" /></td></tr>
  <tr><td><asp:Label ID="LMULNarration1" runat="server" /></td><td><asp:TextBox ID="MULNarration1" runat="server" TextMode="MultiLine" Rows="2" /></td></tr>
  <tr><td><asp:Label ID="LTTDValueDt_TEXT" runat="server" Text="Value Date" /></td><td><td2:TTDateWeb ID="TTDValueDt" runat="server" /></td><td><asp:Label ID="VTTDValueDt_TEXT" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTNCrAmt" runat="server" Text="Credit Txn. Amount" /></td><td><tt:TTtext ID="TTNCrAmt" runat="server" /></td><td><asp:Label ID="VTTNCrAmt" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTNDrAmt" runat="server" Text="Debit Txn. Amount" /></td><td><tt:TTtext ID="TTNDrAmt" runat="server" /></td><td><asp:Label ID="VTTNDrAmt" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTBrID1" runat="server" /></td><td><tt:TTtext ID="TXTBrID1" runat="server" /> <input type="button" id="TTFTXTBrID1" runat="server" value="..." /></td><td><asp:Label ID="VTXTBrID1" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTStCode" runat="server" Text="State Code" /></td><td><tt:TTtext ID="TXTStCode" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TXTGSTNo" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TXTGST" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTPrdID1" runat="server" /></td><td><tt:TTtext ID="TXTPrdID1" runat="server" /> <input type="button" id="TTFTXTPrdID1" runat="server" value="..." /></td><td><asp:Label ID="VTXTPrdID1" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTGLHeadID1" runat="server" /></td><td><tt:TTtext ID="TXTGLHeadID1" runat="server" /></td><td><asp:Label ID="VTXTGLHeadID1" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTAcctID1" runat="server" /></td><td><tt:TTtext ID="TXTAcctID1" runat="server" /> <input type="button" id="TTFTXTAcctID1" runat="server" value="..." /></td><td><asp:Label ID="VTXTAcctID1" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTTDSPanNo" runat="server" /></td><td><tt:TTtext ID="TXTTDSPanNo" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTSTApp" runat="server" /></td><td><tt:TTtext ID="TXTSTApp" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTTDSApp" runat="server" /></td><td><tt:TTtext ID="TXTTDSApp" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNSTRegNo" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNSTPercent" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNSTAmt" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNSTEligiblePercentage" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNSTGrossAmt" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNTDSPercent" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNTDSAmt" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNTLimit" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNTCumAmt" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTCHQNo" runat="server" /></td><td><asp:TextBox ID="TXTCHQNo" runat="server" /></td><td><asp:Label ID="VTXTCHQNo" runat="server" /></td></tr>
</table>
</div>
<table class="status"><tr><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td></tr></table>
<asp:Xml ID="Xml1" runat="server" />
<asp:Xml ID="Xml2" runat="server" />
<asp:Label ID="msgvalue" runat="server" />
<input type="button" id="btnGHUHidden" runat="server" value="GHUHidden" style="display:none" />
<input type="hidden" id="HDNCommon" runat="server" />
<input type="hidden" id="HdnPageQryStrVal" runat="server" />
<input type="hidden" id="HdnScrType" runat="server" />
<input type="hidden" id="HdnErrMsgvalue" runat="server" />
<input type="button" id="btnHdnErrMsg" runat="server" value="HdnErrMsg" style="display:none" />
<input type="button" id="btnToolHidden" runat="server" value="ToolHidden" style="display:none" />
<input type="hidden" id="ToolTxt" runat="server" />
<input type="hidden" id="PrevToolTxt" runat="server" />
<input type="hidden" id="HdnErrMsgTxt" runat="server" />
<input type="hidden" id="HdnMenuID" runat="server" />
<input type="hidden" id="HdnScreenID" runat="server" />
<input type="hidden" id="Hdnxml" runat="server" />
<input type="hidden" id="hdndt" runat="server" />
<asp:Label ID="sbProcess" runat="server" />
<input type="hidden" id="HdnStrTag" runat="server" />
<input type="hidden" id="HDN_HDU_PK_ID" runat="server" />
<input type="hidden" id="HdnDynTlBrChange" runat="server" />
<input type="hidden" id="HDN_URL" runat="server" />
<input type="hidden" id="HDNDisableAll" runat="server" />
<input type="hidden" id="hdnGrdRecStatus" runat="server" />
<input type="hidden" id="HDNBOID" runat="server" />
<input type="hidden" id="HDNIBTNo" runat="server" />
<input type="hidden" id="HDNInsGrpID" runat="server" />
<input type="hidden" id="HDNOprBrID" runat="server" />
<input type="hidden" id="HDNOptnID" runat="server" />
<input type="hidden" id="HDNOptnType" runat="server" />
<asp:Label ID="LTTDChqDt" runat="server" />
<asp:Label ID="LTTDluxtax" runat="server" />
<input type="button" id="btnHidden" runat="server" value="Hidden" style="display:none" />
<input type="hidden" id="HDNQryVUAcronym" runat="server" />
<input type="hidden" id="HDNOptnTypeID" runat="server" />
<input type="hidden" id="HDNTxnIDHdr" runat="server" />
<input type="hidden" id="HDNTxnInsGrpSlNo" runat="server" />
<asp:Label ID="LTXTSTRegNo" runat="server" />
<asp:Label ID="LTXTSTPercent" runat="server" />
<asp:Label ID="LTXTSTAmt" runat="server" />
<asp:Label ID="LTXTSTEligiblePercentage" runat="server" />
<asp:Label ID="LTXTSTGrossAmt" runat="server" />
<asp:Label ID="LTXTTDSPercent" runat="server" />
<asp:Label ID="LTXTTDSAmt" runat="server" />
<asp:Label ID="LTXTTLimit" runat="server" />
<asp:Label ID="LTXTTCumAmt" runat="server" />
<input type="button" id="TTFTXTGlHeadID1" runat="server" value="..." />
<asp:Label ID="VCBOTDSApp" runat="server" />
<asp:Label ID="VCBOSTApp" runat="server" />
</form>
</body>
</html>
