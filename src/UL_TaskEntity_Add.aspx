<%@ Page Inherits="WELNONO.UL_TaskEntity_Add" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td2" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="grd" Namespace="WELNONOFRW.FRW.TTTableControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="sel" Namespace="TTSelector" Assembly="WELNONO" %>
<html>
<head>
  <title>Task Entity Details</title>
  <link rel="stylesheet" href="/Includes/FAS.css" />
  <script type="text/javascript" src="/Includes/FAS.js"></script>
</head>
<body>
<form id="form1" runat="server">
<table class="hdr"><tr><td id="tdMenuPath" runat="server"></td><td id="tdBankName" runat="server"></td><td id="tdPrdDesc" runat="server"></td><td id="tdBusDt" runat="server"></td><td><asp:Label ID="LBLCmpName" runat="server" /></td></tr></table>
<h2><asp:Label ID="LTXTPGCaption" runat="server" Text="Task Entity Details" /></h2>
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
  <tr><td><asp:Label ID="LTXTTaskId" runat="server" Text="Task Id" /></td><td><tt:TTtext ID="TXTTaskId" runat="server" /> <input type="button" id="TTFTXTTaskId" runat="server" value="..." /></td><td><asp:Label ID="VTXTTaskId" runat="server" /></td></tr>
</table></div>
<div id="divDet" runat="server"><table>
  <tr><td><asp:Label ID="LTXTTaskName" runat="server" Text="Task Name" /></td><td><tt:TTtext ID="TXTTaskName" runat="server" /></td><td><asp:Label ID="VTXTTaskName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOTaskType" runat="server" Text="Task Type" /></td><td><asp:DropDownList ID="CBOTaskType" runat="server" AutoPostBack="true" /></td><td><asp:Label ID="VCBOTaskType" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOBasedOn" runat="server" Text="Based On" /></td><td><asp:DropDownList ID="CBOBasedOn" runat="server" /></td><td><asp:Label ID="VCBOBasedOn" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTQryTxt" runat="server" Text="SP Name" /></td><td><tt:TTtext ID="TXTQryTxt" runat="server" /></td><td><asp:Label ID="VTXTQryTxt" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTPath" runat="server" Text="Component Path" /></td><td><tt:TTtext ID="TXTPath" runat="server" /></td><td><asp:Label ID="VTXTPath" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTCompName" runat="server" Text="Component Name" /></td><td><tt:TTtext ID="TXTCompName" runat="server" /></td><td><asp:Label ID="VTXTCompName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTCompNameSpace" runat="server" Text="Namespace Name" /></td><td><tt:TTtext ID="TXTCompNameSpace" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTCompClass" runat="server" Text="Class Name" /></td><td><tt:TTtext ID="TXTCompClass" runat="server" /></td><td><asp:Label ID="VTXTCompClass" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTCompFnName" runat="server" Text="Function Name" /></td><td><tt:TTtext ID="TXTCompFnName" runat="server" /></td><td><asp:Label ID="VTXTCompFnName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOCompFnRtnType" runat="server" Text="Function Return Type" /></td><td><asp:DropDownList ID="CBOCompFnRtnType" runat="server" /></td><td><asp:Label ID="VCBOCompFnRtnType" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTPrmName" runat="server" Text="Parameter Name" /></td><td><tt:TTtext ID="TXTPrmName" runat="server" /></td><td><asp:Label ID="VTXTPrmName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCBOPrmType" runat="server" Text="Parameter Type" /></td><td><asp:DropDownList ID="CBOPrmType" runat="server" /></td><td><asp:Label ID="VCBOPrmType" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCHKOptionalPrm" runat="server" Text="Optional Parameter" /></td><td><asp:CheckBox ID="CHKOptionalPrm" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCHKOutputPrm" runat="server" Text="Output Parameter" /></td><td><asp:CheckBox ID="CHKOutputPrm" runat="server" /></td></tr>
  <tr><td></td><td><grd:Grid ID="GRDParamDet" runat="server" Columns="PrmName,PrmType,OptionalPrm,OutputPrm,PrmId" Fields="TXTPrmName,CBOPrmType,CHKOptionalPrm,CHKOutputPrm,HDNPrmId" Captions="Parameter Name,Parameter Type,Optional,Output,Id" /> <input type="button" id="btnAddToGRDParamDet" runat="server" value="+" /></td><td><asp:Label ID="VGRDParamDet" runat="server" /></td></tr>
</table>
</div>
<table class="status"><tr><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td></tr></table>
<asp:Xml ID="Xml1" runat="server" />
<asp:Xml ID="Xml2" runat="server" />
<asp:Label ID="msgvalue" runat="server" />
<input type="button" id="btnGHUHidden" runat="server" value="GHUHidden" style="display:none" />
<input type="hidden" id="HDNCommon" runat="server" />
<input type="hidden" id="HdnDynTlBrChange" runat="server" />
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
<input type="hidden" id="hdnGrdRecStatus" runat="server" />
<input type="hidden" id="HDNOprBrID" runat="server" />
<input type="hidden" id="HDNPrmId" runat="server" />
<input type="button" id="btnHidden" runat="server" value="Hidden" style="display:none" />
</form>
</body>
</html>
