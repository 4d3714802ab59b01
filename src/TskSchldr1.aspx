<%@ Page Inherits="WELNONO.TskSchldr1" AutoEventWireup="false" %>
<html>
<head>
  <title>Task Scheduler</title>
  <link rel="stylesheet" href="/Includes/FAS.css" />
  <script type="text/javascript">
  // The schedule dialog. FnOnLoad (registered by the page on its first load) shows the part of the
  // chosen frequency and sets the month options; the schedule the opener passes (dialogArguments:
  // the XML of HDNstrxml, one Table of elements) is shown, and OK returns it (returnValue) the same way.
  var closing = false;
  var arrCols = ["ExecWhen", "ExecuteTime", "ExevMT", "Opt", "DtMT", "CntMT", "DysMT", "ExevWK", "WK", "ExevDY", "ExecOn"];
  function $(id) { return document.getElementById(id); }
  function FnShowExecWhen() {
    var strWhen = $("CBOExecWhen").value;
    $("divMonthly").style.display = strWhen == "Monthly" ? "" : "none";
    $("divWeekly").style.display = strWhen == "Weekly" ? "" : "none";
    $("divDaily").style.display = strWhen == "Daily" ? "" : "none";
  }
  function FnOptChange() {
    var blnDay = $("Opt1").checked;
    $("CBODtMT").disabled = !blnDay;
    $("CBOCntMT").disabled = blnDay;
    $("CBODysMT").disabled = blnDay;
  }
  function FnWeekDays(strSet) {
    var arrDays = [];
    for (var i = 0; $("CKLWK_" + i); i++) {
      var chk = $("CKLWK_" + i), strDay = chk.parentNode.getElementsByTagName("label")[0].innerHTML;
      if (strSet != null) chk.checked = ("," + strSet + ",").indexOf("," + strDay + ",") >= 0;
      if (chk.checked) arrDays.push(strDay);
    }
    return arrDays.join(",");
  }
  function FnGetVal(strCol) {
    switch (strCol) {
      case "Opt": return $("Opt1").checked ? "1" : "2";
      case "WK": return FnWeekDays(null);
      case "ExecOn": return $("HDNExecOn").value;
      default: return $("CBO" + strCol).value;
    }
  }
  function FnSetVal(strCol, strVal) {
    switch (strCol) {
      case "Opt": $("Opt1").checked = strVal != "2"; $("Opt2").checked = strVal == "2"; break;
      case "WK": FnWeekDays(strVal); break;
      case "ExecOn": $("HDNExecOn").value = strVal; break;
      default: if ($("CBO" + strCol)) $("CBO" + strCol).value = strVal;
    }
  }
  function FnOnLoad() {
    var strXml = $("HDNstrxml").value;
    if (strXml == "" && typeof window.dialogArguments == "string") strXml = window.dialogArguments;
    if (strXml != "") {
      $("HDNstrxml").value = strXml;
      var xmlDoc = new DOMParser().parseFromString(strXml, "text/xml");
      for (var i = 0; i < arrCols.length; i++) {
        var nod = xmlDoc.getElementsByTagName(arrCols[i])[0];
        if (nod) FnSetVal(arrCols[i], nod.textContent);
      }
    }
    FnShowExecWhen();
    FnOptChange();
  }
  function FnOK() {
    var strWhen = $("CBOExecWhen").value;
    $("HDNExecOn").value = strWhen == "Monthly" ? ($("Opt1").checked ? $("CBODtMT").value : $("CBOCntMT").value + " " + $("CBODysMT").value)
      : (strWhen == "Weekly" ? FnWeekDays(null) : "");
    var strXml = "<NewDataSet><Table>";
    for (var i = 0; i < arrCols.length; i++) {
      var strVal = String(FnGetVal(arrCols[i])).replace(/&/g, "&amp;").replace(/</g, "&lt;").replace(/>/g, "&gt;");
      strXml += "<" + arrCols[i] + ">" + strVal + "</" + arrCols[i] + ">";
    }
    $("HDNstrxml").value = strXml + "</Table></NewDataSet>";
    window.returnValue = $("HDNstrxml").value;
    closing = false;
    window.close();
  }
  </script>
</head>
<body>
<form id="form1" runat="server">
<table class="hdr"><tr><td id="tdBusDt" runat="server"></td></tr></table>
<h2><asp:Label ID="LTXTTaskName" runat="server" Text="Task" /> <asp:Label ID="LBLTaskName" runat="server" /></h2>
<div id="divKeyF" runat="server"><table>
  <tr><td><asp:Label ID="LCBOExecWhen" runat="server" Text="Execute" /></td><td><select id="CBOExecWhen" runat="server" onchange="FnShowExecWhen();"><option>Monthly</option></select></td>
      <td><asp:Label ID="LExecTime" runat="server" Text="at" /></td><td><asp:DropDownList ID="CBOExecuteTime" runat="server"><asp:ListItem>00:00</asp:ListItem><asp:ListItem>01:00</asp:ListItem><asp:ListItem>02:00</asp:ListItem><asp:ListItem>03:00</asp:ListItem><asp:ListItem>04:00</asp:ListItem><asp:ListItem>05:00</asp:ListItem><asp:ListItem>06:00</asp:ListItem><asp:ListItem>07:00</asp:ListItem><asp:ListItem>08:00</asp:ListItem><asp:ListItem>09:00</asp:ListItem><asp:ListItem>10:00</asp:ListItem><asp:ListItem>11:00</asp:ListItem><asp:ListItem>12:00</asp:ListItem><asp:ListItem>13:00</asp:ListItem><asp:ListItem>14:00</asp:ListItem><asp:ListItem>15:00</asp:ListItem><asp:ListItem>16:00</asp:ListItem><asp:ListItem>17:00</asp:ListItem><asp:ListItem>18:00</asp:ListItem><asp:ListItem>19:00</asp:ListItem><asp:ListItem>20:00</asp:ListItem><asp:ListItem>21:00</asp:ListItem><asp:ListItem>22:00</asp:ListItem><asp:ListItem>23:00</asp:ListItem></asp:DropDownList></td></tr>
</table></div>
<div id="divDet" runat="server">
<div id="divMonthly"><table>
  <tr><td><asp:Label ID="LexevMT" runat="server" Text="Every" /></td><td><asp:DropDownList ID="CBOExevMT" runat="server" /> <asp:Label ID="LblMts" runat="server" Text="month(s)" /></td></tr>
  <tr><td><asp:Label ID="LExonMT" runat="server" Text="On" /></td>
      <td><input type="radio" id="Opt1" name="OptMT" runat="server" onclick="FnOptChange();" /> <asp:Label ID="LblMtdys" runat="server" Text="day" /> <asp:DropDownList ID="CBODtMT" runat="server" /><br />
          <input type="radio" id="Opt2" name="OptMT" runat="server" onclick="FnOptChange();" /> <asp:DropDownList ID="CBOCntMT" runat="server"><asp:ListItem>First</asp:ListItem><asp:ListItem>Second</asp:ListItem><asp:ListItem>Third</asp:ListItem><asp:ListItem>Fourth</asp:ListItem><asp:ListItem>Last</asp:ListItem></asp:DropDownList>
          <asp:DropDownList ID="CBODysMT" runat="server"><asp:ListItem>Sunday</asp:ListItem><asp:ListItem>Monday</asp:ListItem><asp:ListItem>Tuesday</asp:ListItem><asp:ListItem>Wednesday</asp:ListItem><asp:ListItem>Thursday</asp:ListItem><asp:ListItem>Friday</asp:ListItem><asp:ListItem>Saturday</asp:ListItem></asp:DropDownList></td></tr>
</table></div>
<div id="divWeekly"><table>
  <tr><td><asp:Label ID="LExevWK" runat="server" Text="Every" /></td><td><select id="CBOExevWK" runat="server"><option>1</option><option>2</option><option>3</option><option>4</option></select> <asp:Label ID="LblWks" runat="server" Text="week(s)" /></td></tr>
  <tr><td><asp:Label ID="LExonWK" runat="server" Text="On" /></td><td><asp:CheckBoxList ID="CKLWK" runat="server" RepeatDirection="Horizontal"><asp:ListItem>Sunday</asp:ListItem><asp:ListItem>Monday</asp:ListItem><asp:ListItem>Tuesday</asp:ListItem><asp:ListItem>Wednesday</asp:ListItem><asp:ListItem>Thursday</asp:ListItem><asp:ListItem>Friday</asp:ListItem><asp:ListItem>Saturday</asp:ListItem></asp:CheckBoxList></td></tr>
</table></div>
<div id="divDaily"><table>
  <tr><td><asp:Label ID="LexevDY" runat="server" Text="Every" /></td><td><select id="CBOExevDY" runat="server"><option>1</option><option>2</option><option>3</option><option>4</option><option>5</option><option>6</option><option>7</option></select> <asp:Label ID="Lbldys" runat="server" Text="day(s)" /></td></tr>
</table></div>
</div>
<input type="hidden" id="HDNExecOn" runat="server" />
<input type="hidden" id="HDNstrxml" runat="server" />
<input type="button" id="btnOK" runat="server" value="OK" onclick="FnOK();" />
<input type="button" id="btnClose" runat="server" value="Close" onclick="closing = true; window.close();" />
</form>
</body>
</html>
