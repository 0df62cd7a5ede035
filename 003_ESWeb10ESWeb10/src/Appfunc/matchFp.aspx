<%@ Page AutoEventWireup="false" Inherits="ESWeb10.matchFp" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Match</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="form1" runat="server">

</form>
</body>
</html>
