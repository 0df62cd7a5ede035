<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_downLoadXL" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Download</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Label ID="l1" runat="server"></asp:Label>
</form>
</body>
</html>
