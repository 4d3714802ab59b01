<%@ Page Inherits="WELNONO.UL_TaskEntity_View" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td2" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="grd" Namespace="WELNONOFRW.FRW.TTTableControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="sel" Namespace="TTSelector" Assembly="WELNONO" %>
<html>
<head>
  <title>Task Entity View</title>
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
  <tr><td><asp:Label ID="LVLBTaskName" runat="server" /></td><td><asp:TextBox ID="VLBTaskName" runat="server" /></td><td><asp:Label ID="VVLBTaskName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBTaskType" runat="server" /></td><td><asp:TextBox ID="VLBTaskType" runat="server" /></td><td><asp:Label ID="VVLBTaskType" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBQryTxt" runat="server" /></td><td><asp:TextBox ID="VLBQryTxt" runat="server" /></td><td><asp:Label ID="VVLBQryTxt" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBPath" runat="server" /></td><td><asp:TextBox ID="VLBPath" runat="server" /></td><td><asp:Label ID="VVLBPath" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBCompName" runat="server" /></td><td><asp:TextBox ID="VLBCompName" runat="server" /></td><td><asp:Label ID="VVLBCompName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBCompNameSpace" runat="server" /></td><td><asp:TextBox ID="VLBCompNameSpace" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBCompClass" runat="server" /></td><td><asp:TextBox ID="VLBCompClass" runat="server" /></td><td><asp:Label ID="VVLBCompClass" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBCompFnName" runat="server" /></td><td><asp:TextBox ID="VLBCompFnName" runat="server" /></td><td><asp:Label ID="VVLBCompFnName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBCompFnRtnType" runat="server" /></td><td><asp:TextBox ID="VLBCompFnRtnType" runat="server" /></td><td><asp:Label ID="VVLBCompFnRtnType" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBPrmName" runat="server" /></td><td><asp:TextBox ID="VLBPrmName" runat="server" /></td><td><asp:Label ID="VVLBPrmName" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LVLBPrmType" runat="server" /></td><td><asp:TextBox ID="VLBPrmType" runat="server" /></td><td><asp:Label ID="VVLBPrmType" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCHKOptionalPrm" runat="server" Text="Optional Parameter" /></td><td><asp:CheckBox ID="CHKOptionalPrm" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LCHKOutputPrm" runat="server" Text="Output Parameter" /></td><td><asp:CheckBox ID="CHKOutputPrm" runat="server" /></td></tr>
  <tr><td></td><td><grd:Grid ID="GRDParamDet" runat="server" Columns="PrmName,PrmType,OptionalPrm,OutputPrm,PrmId" Captions="Parameter Name,Parameter Type,Optional,Output,Id" /> <input type="button" id="btnAddToGRDParamDet" runat="server" value="+" /></td><td><asp:Label ID="VGRDParamDet" runat="server" /></td></tr>
</table>
</div>
<table class="status"><tr><td id="sbModifiedBy" runat="server"></td><td id="sbModifiedDate" runat="server"></td><td id="sbRecStatus" runat="server"></td><td id="sbRecModifiedStatus" runat="server"></td><td id="sbUsrPnl" runat="server"></td><td id="sbDatePnl" runat="server"></td><td id="sbOprTag" runat="server"></td></tr></table>
<asp:Xml ID="Xml1" runat="server" />
<asp:Xml ID="Xml2" runat="server" />
<asp:Label ID="msgvalue" runat="server" />
<input type="button" id="btnGHUHidden" runat="server" value="GHUHidden" style="display:none" />
<input type="hidden" id="HDNCommon" runat="server" />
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
<input type="hidden" id="hdnGrdRecStatus" runat="server" />
<input type="hidden" id="HDNOprBrID" runat="server" />
<input type="hidden" id="HDNPrmId" runat="server" />
<input type="button" id="btnHidden" runat="server" value="Hidden" style="display:none" />
<input type="hidden" id="HdnDynTlBrChange" runat="server" />
<input type="hidden" id="HdnPageQryStrVal" runat="server" />
<input type="hidden" id="HdnScrType" runat="server" />
<input type="hidden" id="ToolTxt" runat="server" />
<input type="hidden" id="HdnStrTag" runat="server" />
</form>
</body>
</html>
