<%@ Application Inherits="ESWeb10.ESWeb10.Global_asax" %>
