<%@ Page Inherits="WELNONO.UL_EODLog_Add" AutoEventWireup="false" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td2" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="grd" Namespace="WELNONOFRW.FRW.TTTableControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="sel" Namespace="TTSelector" Assembly="WELNONO" %>
<html>
<head>
  <title>EOD Log</title>
  <link rel="stylesheet" href="/Includes/FAS.css" />
  <script type="text/javascript" src="/Includes/FAS.js"></script>
</head>
<body>
<form id="form1" runat="server">
<table class="hdr"><tr><td id="tdMenuPath" runat="server"></td><td id="tdBankName" runat="server"></td><td id="tdPrdDesc" runat="server"></td><td id="tdBusDt" runat="server"></td><td><asp:Label ID="LBLCmpName" runat="server" /></td></tr></table>
<h2><asp:Label ID="LTXTPGCaption" runat="server" Text="EOD Log" /></h2>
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
  <tr><td><asp:Label ID="LTXTBrId" runat="server" Text="Branch ID" /></td><td><tt:TTtext ID="TXTBrId" runat="server" /> <input type="button" id="TTFTXTBrId" runat="server" value="..." /></td><td><asp:Label ID="VTXTBrId" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOExecTime" runat="server" Text="Frequency" /></td><td><asp:DropDownList ID="CBOExecTime" runat="server" /></td><td><asp:Label ID="VCBOExecTime" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTDBusnsDt_TEXT" runat="server" Text="Business Date" /></td><td><td2:TTDateWeb ID="TTDBusnsDt" runat="server" /></td><td><asp:Label ID="VTTDBusnsDt_TEXT" runat="server" /></td></tr>
</table></div>
<div id="divDet" runat="server"><table>
  <tr><td></td><td><grd:Grid ID="GRDFailedTsk" runat="server" Columns="TaskName,Status" /> <input type="button" id="btnAddToGRDFailedTsk" runat="server" value="+" /></td></tr>
  <tr><td></td><td><asp:Label ID="lblHeading" runat="server" /><sel:TTSelector ID="TTSelector1" runat="server" /></td></tr>
</table>
</div>
<table class="status"><tr><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td></tr></table>
<asp:Xml ID="Xml1" runat="server" />
<asp:Xml ID="Xml2" runat="server" />
<asp:Label ID="msgvalue" runat="server" />
<input type="button" id="btnGHUHidden" runat="server" value="GHUHidden" style="display:none" />
<input type="hidden" id="HDNCommon" runat="server" />
<input type="hidden" id="HdnDynTlBrChange" runat="server" />
<input type="hidden" id="HdnPageQryStrVal" runat="server" />
<input type="hidden" id="HdnScrType" runat="server" />
<input type="button" id="btnHdnErrMsg" runat="server" value="HdnErrMsg" style="display:none" />
<input type="button" id="btnToolHidden" runat="server" value="ToolHidden" style="display:none" />
<input type="hidden" id="HdnErrMsgTxt" runat="server" />
<input type="hidden" id="HdnMenuID" runat="server" />
<input type="hidden" id="HdnScreenID" runat="server" />
<input type="hidden" id="hdndt" runat="server" />
<asp:Label ID="sbProcess" runat="server" />
<input type="hidden" id="HdnStrTag" runat="server" />
<input type="hidden" id="hdnGrdRecStatus" runat="server" />
<input type="button" id="btnHidden" runat="server" value="Hidden" style="display:none" />
<input type="hidden" id="HdnScrName" runat="server" />
<input type="hidden" id="HdnSelRow" runat="server" />
<input type="hidden" id="HdnPstBck" runat="server" />
<input type="hidden" id="HdnHide" runat="server" />
<input type="hidden" id="HdnBtnName" runat="server" />
<input type="hidden" id="HdnErrMsgvalue" runat="server" />
<input type="hidden" id="ToolTxt" runat="server" />
<input type="hidden" id="PrevToolTxt" runat="server" />
<input type="hidden" id="Hdnxml" runat="server" />
<input type="hidden" id="HDN_HDU_PK_ID" runat="server" />
</form>
</body>
</html>
