<%@ Page Inherits="WELNONO.UI_MainMenu" %>
<html>
<head>
  <title>FAS - Main Menu</title>
  <script type="text/javascript" src="/Includes/FAS.js"></script>
</head>
<body>
  <form id="frmMainMenu" runat="server">
    <h3 id="LBLPrdDesc" runat="server"></h3>
    <div id="LBLUsrInfo" runat="server"></div>
    <ul id="ULMenu" runat="server"></ul>
    <a id="LnkSignOut" runat="server" href="/UI_MainMenu.aspx?SignOut=Y">Sign out</a>
  </form>
</body>
</html>
