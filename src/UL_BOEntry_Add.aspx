<%@ Page Inherits="WELNONO.UL_BOEntry_Add" %>
<%@ Register TagPrefix="tt" Namespace="TTtext.FRW" Assembly="WELNONO" %>
<%@ Register TagPrefix="td2" Namespace="TTDateWeb.TTControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="grd" Namespace="WELNONOFRW.FRW.TTTableControl" Assembly="WELNONO" %>
<%@ Register TagPrefix="sel" Namespace="TTSelector" Assembly="WELNONO" %>
<html>
<head>
  <title>Business Operation Entry</title>
  <link rel="stylesheet" href="/Includes/FAS.css" />
  <script type="text/javascript" src="/Includes/FAS.js"></script>
</head>
<body>
<form id="form1" runat="server">
<table class="hdr"><tr><td id="tdMenuPath" runat="server"></td><td id="tdBankName" runat="server"></td><td id="tdPrdDesc" runat="server"></td><td id="tdBusDt" runat="server"></td><td><asp:Label ID="LBLCmpName" runat="server" /></td></tr></table>
<h2><asp:Label ID="LTXTPGCaption" runat="server" Text="Business Operation" /></h2>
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
  <tr><td><asp:Label ID="LTTNInsGrpID" runat="server" Text="Transaction ID" /></td><td><tt:TTtext ID="TTNInsGrpID" runat="server" /> <input type="button" id="TTFTTNInsGrpID" runat="server" value="..." /></td></tr>
  <tr><td><asp:Label ID="LTTDBusnDt_TEXT" runat="server" Text="BusnDt" /></td><td><td2:TTDateWeb ID="TTDBusnDt" runat="server" /></td><td><asp:Label ID="VTTDBusnDt_TEXT" runat="server" /></td></tr>
</table></div>
<div id="divDet" runat="server"><table>
  <tr><td><asp:Label ID="LCBOHeadType" runat="server" Text="HeadType" /></td><td><asp:DropDownList ID="CBOHeadType" runat="server" /></td></tr>
  <tr><td></td><td><grd:Grid ID="GRDTransactions" runat="server" Columns="HeadType,OppBrId,OppAcctId,OppOprID,DDAmount,CommAmount,ServiceTax,Narration" Fields="CBOHeadType,TXTOppBrId,TXTOppAcctId,TXTOppOprID,TTNDDAmount,TTNCommAmount,TTNServiceTax,MULNarration" /> <input type="button" id="btnAddToGRDTransactions" runat="server" value="+" /></td><td><asp:Label ID="VGRDTransactions" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LLBLOppPrdId" runat="server" Text="Product ID" /></td><td><asp:TextBox ID="LBLOppPrdId" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LMULNarration" runat="server" Text="Narration" /></td><td><asp:TextBox ID="MULNarration" runat="server" TextMode="MultiLine" Rows="2" /></td></tr>
  <tr><td><asp:Label ID="LTTDInstrDt_TEXT" runat="server" Text="Instrument Date" /></td><td><td2:TTDateWeb ID="TTDInstrDt" runat="server" /></td><td><asp:Label ID="VTTDInstrDt_TEXT" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTNCommAmount" runat="server" Text="Exchange Amount" /></td><td><tt:TTtext ID="TTNCommAmount" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTNDDAmount" runat="server" Text="Txn Amount" /></td><td><tt:TTtext ID="TTNDDAmount" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTTNServiceTax" runat="server" Text="Service Tax" /></td><td><tt:TTtext ID="TTNServiceTax" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTChequeDt" runat="server" Text="ChequeDt" /></td><td><tt:TTtext ID="TXTChequeDt" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTChequeNo" runat="server" Text="ChequeNo" /></td><td><tt:TTtext ID="TXTChequeNo" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTDrawnBr" runat="server" Text="Payable Branch" /></td><td><tt:TTtext ID="TXTDrawnBr" runat="server" /> <input type="button" id="TTFTXTDrawnBr" runat="server" value="..." /> <asp:TextBox ID="DTXTDrawnBr" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTFavouring" runat="server" Text="Favouring" /></td><td><tt:TTtext ID="TXTFavouring" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTInstrNo" runat="server" Text="Instrument No" /></td><td><tt:TTtext ID="TXTInstrNo" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTOppAcctId" runat="server" Text="Account ID" /></td><td><tt:TTtext ID="TXTOppAcctId" runat="server" /> <input type="button" id="TTFTXTOppAcctId" runat="server" value="..." /> <asp:TextBox ID="DTXTOppAcctId" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTOppBrId" runat="server" Text="Branch ID" /></td><td><tt:TTtext ID="TXTOppBrId" runat="server" /> <input type="button" id="TTFTXTOppBrId" runat="server" value="..." /> <asp:TextBox ID="DTXTOppBrId" runat="server" /></td></tr>
  <tr><td><asp:Label ID="LTXTOppOprID" runat="server" Text="BO ID" /></td><td><tt:TTtext ID="TXTOppOprID" runat="server" /> <input type="button" id="TTFTXTOppOprID" runat="server" value="..." /> <asp:TextBox ID="DTXTOppOprID" runat="server" /></td></tr>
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
<input type="button" id="btnHidden" runat="server" value="Hidden" style="display:none" />
</form>
</body>
</html>
