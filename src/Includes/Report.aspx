<%@ Page Inherits="WELNONO.Report" %>
<%-- Stand-in for the report server: the record that a screen prints, as its OM reads it (Includes/Report.aspx.vb). --%>
<html>
<head><title>Report</title></head>
<body>
  <p>Stand-in for the report server: the record's rows as the screen reads them.</p>
  <h3 id="LBLCaption" runat="server"></h3>
  <div id="DIVRows" runat="server"></div>
</body>
</html>
