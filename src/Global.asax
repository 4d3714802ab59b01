<%@ Application Inherits="WELNONO.Global_asax" %>
