<%@ Page Inherits="WELNONO.UL_MiscTrans_Add" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td2" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="grd" Namespace="WELNONOFRW.FRW.TTTableControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="sel" Namespace="TTSelector" Assembly="WELNONO" %>
<html>
<head>
  <title>Miscellaneous Transaction Voucher</title>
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
  <tr><td><asp:Label ID="LCHKIsRvrsl" runat="server" Text="Reversal" /></td><td><asp:CheckBox ID="CHKIsRvrsl" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTAcctID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTBrID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTGlHeadID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTPrdID" runat="server" /></td></tr>
  <tr><td></td><td><tt:TTtext ID="TTNDAcctlsas" runat="server" /></td></tr>
  <tr><td></td><td><grd:Grid ID="GRDTranDet" runat="server" Columns="TxnType,TxnCyID,ValueDt,BrID,PrdID,GlHeadID,AcctID,DrAmt,CrAmt,Narration" Fields="CBOTxnType,CBOTxnCyID,TTDValueDt,TXTBrID,TXTPrdID,TXTGlHeadID,TXTAcctID,TTNDrAmt,TTNCrAmt,MULNarration" /> <input type="button" id="btnAddToGRDTranDet" runat="server" value="+" /></td><td><asp:Label ID="VGRDTranDet" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LMULNarration" runat="server" Text="Narration" /></td><td><asp:TextBox ID="MULNarration" runat="server" TextMode="MultiLine" Rows="2" /></td></tr>
  <tr><td><asp:Label ID="LTTDValueDt_TEXT" runat="server" Text="Value Date" /></td><td><td2:TTDateWeb ID="TTDValueDt" runat="server" /></td><td><asp:Label ID="VTTDValueDt_TEXT" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTNCrAmt" runat="server" Text="Credit Txn. Amount" /></td><td><tt:TTtext ID="TTNCrAmt" runat="server" /></td><td><asp:Label ID="VTTNCrAmt" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTNDrAmt" runat="server" Text="Debit Txn. Amount" /></td><td><tt:TTtext ID="TTNDrAmt" runat="server" /></td><td><asp:Label ID="VTTNDrAmt" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTAcctID" runat="server" Text="Account ID" /></td><td><tt:TTtext ID="TXTAcctID" runat="server" /> <input type="button" id="TTFTXTAcctID" runat="server" value="..." /></td><td><asp:Label ID="VTXTAcctID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTBrID" runat="server" Text="Branch ID" /></td><td><tt:TTtext ID="TXTBrID" runat="server" /> <input type="button" id="TTFTXTBrID" runat="server" value="..." /></td><td><asp:Label ID="VTXTBrID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTGlHeadID" runat="server" Text="GL Head ID" /></td><td><tt:TTtext ID="TXTGlHeadID" runat="server" /> <input type="button" id="TTFTXTGlHeadID" runat="server" value="..." /></td><td><asp:Label ID="VTXTGlHeadID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTPrdID" runat="server" Text="Product ID" /></td><td><tt:TTtext ID="TXTPrdID" runat="server" /> <input type="button" id="TTFTXTPrdID" runat="server" value="..." /></td><td><asp:Label ID="VTXTPrdID" runat="server" /></td></tr>
  <tr id="attachment_tr" runat="server"><td><asp:Label ID="lblattach" runat="server" Text="Office Note" /></td><td><div id="attach_div" runat="server"><input type="button" id="attach" runat="server" value="Attach" onclick="openWindow('/Attachment.aspx')" /> <span id="filename"></span></div><asp:TextBox ID="lblfilename" runat="server" /></td></tr>
</table>
</div>
<table class="status"><tr><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td></tr></table>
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
<input type="hidden" id="HDNOptnTypeID" runat="server" />
<input type="hidden" id="HDNTxnIDHdr" runat="server" />
<input type="hidden" id="HDNTxnInsGrpSlNo" runat="server" />
<input type="hidden" id="HdnPageQryStrVal" runat="server" />
<input type="hidden" id="HdnScrType" runat="server" />
<asp:Xml ID="Xml1" runat="server" />
<asp:Xml ID="Xml2" runat="server" />
<asp:Label ID="msgvalue" runat="server" />
<input type="button" id="btnGHUHidden" runat="server" value="GHUHidden" style="display:none" />
<input type="hidden" id="HDNCommon" runat="server" />
<input type="hidden" id="HdnErrMsgvalue" runat="server" />
<input type="button" id="btnHdnErrMsg" runat="server" value="HdnErrMsg" style="display:none" />
<input type="button" id="btnHidden" runat="server" value="Hidden" style="display:none" />
<input type="hidden" id="HDNQryVUAcronym" runat="server" />
<asp:Label ID="user_id" runat="server" />
<asp:Label ID="userrole" runat="server" />
</form>
</body>
</html>
