<%@ Application Inherits="activecomportvb.Global" %>
