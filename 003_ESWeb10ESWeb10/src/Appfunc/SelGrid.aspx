<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.SelGrid" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Users</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:ListBox ID="lstUsers" runat="server" SelectionMode="Multiple" Rows="12" />
<input type="hidden" id="hiduserid" runat="server" />
<input type="hidden" id="hidusername" runat="server" />
</form>
</body>
</html>
