<%@ Page Language="C#" %>
<html>
<head><title>Error</title></head>
<body>
  <h3>The request could not be completed</h3>
  <div id="errmsg"><%= Server.HtmlEncode(Convert.ToString(Session["TTErrMsg"])) %></div>
  <p><a href="/UI_login.aspx">Sign in again</a></p>
</body>
</html>
