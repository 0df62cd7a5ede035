<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_rcHead" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Records</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/list.js"></script>
</head>
<body>
<form id="form1" runat="server">
<b><%= msRptName %></b>
<input type="button" id="btnAdd" runat="server" value="New" onclick="clkMenu(1)" />
<input type="button" value="Query" onclick="clkMenu(2)" />
<input type="button" value="List" onclick="clkMenu(4)" />
<input type="hidden" id="hidRepRef" runat="server" />
<input type="hidden" id="hidFlag" runat="server" />
</form>
</body>
</html>
