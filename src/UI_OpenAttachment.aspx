<%@ Page Inherits="WELNONO.UI_OpenAttachment" %><form id="form1" runat="server"></form>
