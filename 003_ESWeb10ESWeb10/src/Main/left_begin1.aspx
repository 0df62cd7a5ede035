<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.left_begin1" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Menu</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/tree.js"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:TreeView ID="tvTreeView" runat="server" />
</form>
</body>
</html>
