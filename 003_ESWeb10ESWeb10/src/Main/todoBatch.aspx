<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Main_todoBatch" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Batch</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:Panel ID="panelMain" runat="server"></asp:Panel>
</form>
</body>
</html>
