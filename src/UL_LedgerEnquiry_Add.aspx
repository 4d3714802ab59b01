<%@ Page Inherits="WELNONO.UL_LedgerEnquiry_Add" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td2" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="grd" Namespace="WELNONOFRW.FRW.TTTableControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="sel" Namespace="TTSelector" Assembly="WELNONO" %>
<html>
<head>
  <title>Ledger Enquiry</title>
  <link rel="stylesheet" href="/Includes/FAS.css" />
  <script type="text/javascript" src="/Includes/FAS.js"></script>
<script type="text/javascript">
// The option's client tasks (the OM names them in evTaskName): show the GL head or the account field.
function FnShowRows(cls, show) { var r = document.getElementsByClassName(cls), i; for (i = 0; i < r.length; i++) r[i].style.display = show ? '' : 'none'; }
function TskGLEnqVisible() { FnShowRows('glenq', true); }
function TskGLEnqHide() { FnShowRows('glenq', false); }
function TskACEnqVisible() { FnShowRows('acenq', true); }
function TskACEnqHide() { FnShowRows('acenq', false); }
</script>
</head>
<body>
<form id="form1" runat="server">
<table class="hdr"><tr><td id="tdMenuPath" runat="server"></td><td id="tdBankName" runat="server"></td><td id="tdPrdDesc" runat="server"></td><td id="tdBusDt" runat="server"></td><td><asp:Label ID="LBLCmpName" runat="server" /></td></tr></table>
<h2><asp:Label ID="LTXTPGCaption" runat="server" Text="LedgerEnquiry" /></h2>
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
  <tr><td><asp:Label ID="LCBOOption" runat="server" Text="Option" /></td><td><asp:DropDownList ID="CBOOption" runat="server" /></td><td><asp:Label ID="VCBOOption" runat="server" /></td></tr>
  <tr class="glenq"><td><asp:Label ID="LTXTGLHeadID" runat="server" Text="GLHeadID" /></td><td><tt:TTtext ID="TXTGLHeadID" runat="server" /> <input type="button" id="TTFTXTGLHeadID" runat="server" value="..." /></td><td><asp:Label ID="VTXTGLHeadID" runat="server" /></td></tr>
  <tr class="glenq"><td></td><td><asp:TextBox ID="DTXTGLHeadID" runat="server" /></td></tr>
  <tr class="acenq"><td><asp:Label ID="LTXTAcctID" runat="server" Text="AccountID" /></td><td><tt:TTtext ID="TXTAcctID" runat="server" /> <input type="button" id="TTFTXTAcctID" runat="server" value="..." /></td><td><asp:Label ID="VTXTAcctID" runat="server" /></td></tr>
  <tr class="acenq"><td></td><td><asp:TextBox ID="DTXTAcctID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTBrID" runat="server" Text="BranchID" /></td><td><tt:TTtext ID="TXTBrID" runat="server" /> <input type="button" id="TTFTXTBrID" runat="server" value="..." /></td><td><asp:Label ID="VTXTBrID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTBrID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTOprtngBrID" runat="server" Text="OprBranchID" /></td><td><tt:TTtext ID="TXTOprtngBrID" runat="server" /> <input type="button" id="TTFTXTOprtngBrID" runat="server" value="..." /></td><td><asp:Label ID="VTXTOprtngBrID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTOprtngBrID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTPrdID" runat="server" Text="ProductID" /></td><td><tt:TTtext ID="TXTPrdID" runat="server" /> <input type="button" id="TTFTXTPrdID" runat="server" value="..." /></td><td><asp:Label ID="VTXTPrdID" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTPrdID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTDValDt_TEXT" runat="server" Text="From Date" /></td><td><td2:TTDateWeb ID="TTDValDt" runat="server" /></td><td><asp:Label ID="VTTDValDt_TEXT" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTDAvalDt_TEXT" runat="server" Text="To Date" /></td><td><td2:TTDateWeb ID="TTDAvalDt" runat="server" /></td><td><asp:Label ID="VTTDAvalDt_TEXT" runat="server" /></td></tr>
</table></div>
<div id="divDet" runat="server"><table>
  <tr><td colspan="2"><asp:Label ID="lblQryResHead" runat="server" /></td></tr>
  <tr><td colspan="2"><sel:TTSelector ID="TTSFieldDtls" runat="server" /></td></tr>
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
<input type="button" id="btnHidden" runat="server" value="Hidden" style="display:none" />
</form>
</body>
</html>
