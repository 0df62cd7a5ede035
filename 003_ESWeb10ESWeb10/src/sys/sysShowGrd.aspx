<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysShowGrd" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Users</title>
<link rel="stylesheet" href="../css/es.css" />
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="grd" runat="server" AutoGenerateColumns="true" EnableViewState="false" />
</form>
</body>
</html>
