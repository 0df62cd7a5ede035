<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.ProcStateTree_" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Process</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">

</form>
</body>
</html>
