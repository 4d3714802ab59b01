<%@ Page Inherits="WELNONO.Attachment" %>
<html>
<head>
  <title>Attachment</title>
  <script type="text/javascript" src="/Includes/FAS.js"></script>
</head>
<body>
  <form id="form1" runat="server" enctype="multipart/form-data">
    <asp:ScriptManager ID="sm1" runat="server" EnablePartialRendering="false" />
    <asp:FileUpload ID="Txt_fileupload" runat="server" />
    <asp:Button ID="btnupload" runat="server" Text="Upload" />
    <asp:Button ID="btnview" runat="server" Text="View" />
    <br />
    <asp:Label ID="StatusLabel" runat="server" />
    <asp:Label ID="lblfilename" runat="server" />
  </form>
</body>
</html>
