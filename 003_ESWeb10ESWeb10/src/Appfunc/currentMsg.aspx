<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_currentMsg" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Messages</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/list.js"></script>
</head>
<body onload="pollMsg()">
<form id="form1" runat="server">

</form>
</body>
</html>
