<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.main_Framemain" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Form</title>
</head>
<frameset rows="*">
<frame name="main" src="../Appfunc/main.aspx<%= sUrl %>" />
</frameset>
</html>
