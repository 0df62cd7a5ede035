<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.notice1" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Notice</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="lblSend_Date" runat="server"></asp:Label>
<asp:Label ID="lblTitle" runat="server"></asp:Label>
<asp:Label ID="lblBody" runat="server"></asp:Label>
</form>
</body>
</html>
