<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.ProcStateTree_" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Process</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/list.js"></script>
</head>
<body onload="showSchedule()">
<form id="Form1" runat="server">
<table id="schedule" border="1" cellspacing="0" cellpadding="3"><tr><th>Task</th><th>User</th><th>State</th><th>Created</th><th>Done</th></tr></table>
</form>
</body>
</html>
