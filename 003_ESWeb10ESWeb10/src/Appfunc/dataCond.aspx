<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_dataCond" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Conditions</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/list.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<input type="button" id="btnQry" runat="server" value="Query" CausesValidation="false" />
<asp:Table ID="tCond" runat="server" />
<asp:ValidationSummary ID="ValidationSummary1" runat="server" />
</form>
</body>
</html>
