<%@ Page Inherits="WELNONO.UL_GLHeadCode_Add" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td2" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="grd" Namespace="WELNONOFRW.FRW.TTTableControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="sel" Namespace="TTSelector" Assembly="WELNONO" %>
<html>
<head>
  <title>Head Code Creation</title>
  <link rel="stylesheet" href="/Includes/FAS.css" />
  <script type="text/javascript" src="/Includes/FAS.js"></script>
</head>
<body>
<form id="form1" runat="server">
<table class="hdr"><tr><td id="tdMenuPath" runat="server"></td><td id="tdBankName" runat="server"></td><td id="tdPrdDesc" runat="server"></td><td id="tdBusDt" runat="server"></td><td><asp:Label ID="LBLCmpName" runat="server" /></td></tr></table>
<h2><asp:Label ID="LTXTPGCaption" runat="server" Text="Head Code Creation" /></h2>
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
  <tr><td></td><td><sel:TTTreeView ID="TREGLHeadDet" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTGLHeadId" runat="server" Text="GL Head ID" /></td><td><tt:TTtext ID="TXTGLHeadId" runat="server" /> <input type="button" id="TTFTXTGLHeadId" runat="server" value="..." /></td><td><asp:Label ID="VTXTGLHeadId" runat="server" /></td></tr>
</table></div>
<div id="divDet" runat="server"><table>
  <tr><td><asp:Label ID="LTXTHeadName" runat="server" Text="Head Name" /></td><td><tt:TTtext ID="TXTHeadName" runat="server" /></td><td><asp:Label ID="VTXTHeadName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOHeadType" runat="server" Text="Head Type" /></td><td><asp:DropDownList ID="CBOHeadType" runat="server" /></td><td><asp:Label ID="VCBOHeadType" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOHeadCatg" runat="server" Text="Head Category" /></td><td><asp:DropDownList ID="CBOHeadCatg" runat="server" /></td><td><asp:Label ID="VCBOHeadCatg" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTTopLvlHeadId" runat="server" Text="Top Level Head ID" /></td><td><tt:TTtext ID="TXTTopLvlHeadId" runat="server" /> <input type="button" id="TTFTXTTopLvlHeadId" runat="server" value="..." /></td><td><asp:Label ID="VTXTTopLvlHeadId" runat="server" /></td></tr>
  <tr><td></td><td><asp:TextBox ID="DTXTTopLvlHeadId" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTCatgId" runat="server" Text="CatgId" /></td><td><tt:TTtext ID="TXTCatgId" runat="server" /> <input type="button" id="TTFTXTCatgId" runat="server" value="..." /></td><td><asp:Label ID="VTXTCatgId" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTCatgName" runat="server" Text="CatgName" /></td><td><tt:TTtext ID="TXTCatgName" runat="server" /></td><td><asp:Label ID="VTXTCatgName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTBALCATGID" runat="server" Text="BalSheet Category ID" /></td><td><tt:TTtext ID="TXTBALCATGID" runat="server" /> <input type="button" id="TTFTXTBALCATGID" runat="server" value="..." /></td><td><asp:Label ID="VTXTBALCATGID" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTBALCatgName" runat="server" Text="BalSheet Category Name" /></td><td><tt:TTtext ID="TXTBALCatgName" runat="server" /></td><td><asp:Label ID="VTXTBALCatgName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCHKPostedHead" runat="server" Text="Posted Head" /></td><td><asp:CheckBox ID="CHKPostedHead" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCHKDirectPosting" runat="server" Text="Direct Posting" /></td><td><asp:CheckBox ID="CHKDirectPosting" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCHKHasLwLvl" runat="server" Text="HasLwLvl" /></td><td><asp:CheckBox ID="CHKHasLwLvl" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCHKMultiCyId" runat="server" Text="Multi Currency(Y/N)" /></td><td><asp:CheckBox ID="CHKMultiCyId" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOCyId" runat="server" Text="Currency Id" /></td><td><asp:DropDownList ID="CBOCyId" runat="server" /></td></tr>
</table>
</div>
<table class="status"><tr><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td></tr></table>
<asp:Xml ID="Xml1" runat="server" />
<asp:Xml ID="Xml2" runat="server" />
<asp:Label ID="msgvalue" runat="server" />
<input type="button" id="btnGHUHidden" runat="server" value="GHUHidden" style="display:none" />
<input type="hidden" id="HDNCommon" runat="server" />
<input type="hidden" id="HdnScrType" runat="server" />
<input type="hidden" id="HdnErrMsgvalue" runat="server" />
<input type="button" id="btnHdnErrMsg" runat="server" value="HdnErrMsg" style="display:none" />
<input type="button" id="btnToolHidden" runat="server" value="ToolHidden" style="display:none" />
<input type="hidden" id="PrevToolTxt" runat="server" />
<input type="hidden" id="HdnErrMsgTxt" runat="server" />
<input type="hidden" id="HdnMenuID" runat="server" />
<input type="hidden" id="HdnScreenID" runat="server" />
<input type="hidden" id="Hdnxml" runat="server" />
<input type="hidden" id="hdndt" runat="server" />
<asp:Label ID="sbProcess" runat="server" />
<input type="hidden" id="HDN_HDU_PK_ID" runat="server" />
<input type="hidden" id="HDN_URL" runat="server" />
<input type="hidden" id="HDNDisableAll" runat="server" />
<input type="hidden" id="HDNOprBrID" runat="server" />
<input type="button" id="btnHidden" runat="server" value="Hidden" style="display:none" />
<input type="hidden" id="HdnPageQryStrVal" runat="server" />
<input type="hidden" id="ToolTxt" runat="server" />
<input type="hidden" id="HdnStrTag" runat="server" />
<input type="hidden" id="HdnDynTlBrChange" runat="server" />
</form>
</body>
</html>
