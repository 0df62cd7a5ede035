<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_dataFilter" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Filter</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="form1" runat="server">
<input type="button" id="btnOk" runat="server" value="OK" />
<asp:Table ID="tabCond" runat="server" />
</form>
</body>
</html>
