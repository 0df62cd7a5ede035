<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_InputVar" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Input</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/book.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="Grid" runat="server" AutoGenerateColumns="true" />
<input type="hidden" id="hidRecordCount" runat="server" />
<input type="button" value="OK" onclick="ES.book.inputsOk()" />
<input type="button" value="Cancel" onclick="doCancel()" />
<script type="text/javascript">ES.book.inputVars();</script>
</form>
</body>
</html>
