<%@ Page Inherits="WELNONO.UI_login" %>
<%-- Plain sign-in stand-in: a user id and password checked against SAM_tUser; no licence, trial or single sign-on. --%>
<html>
<head>
  <title>FAS - Sign in</title>
</head>
<body>
  <form id="frmLogin" runat="server">
    <h3>Finance Accounting System - Sign in</h3>
    <table>
      <tr><td><label for="TXTUsrId">User id</label></td><td><input type="text" id="TXTUsrId" runat="server" maxlength="30" /></td></tr>
      <tr><td><label for="TXTPwd">Password</label></td><td><input type="password" id="TXTPwd" runat="server" maxlength="50" /></td></tr>
      <tr><td></td><td><input type="submit" id="BtnSignIn" runat="server" value="Sign in" /></td></tr>
    </table>
    <div id="LBLMsg" runat="server" style="color:#b00000"></div>
  </form>
</body>
</html>
