<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.popupTree" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Tree</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/popup.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:TextBox ID="TextBox1" runat="server" />
<asp:TreeView ID="tvTreeView" runat="server" />
<input type="button" id="btnOK" runat="server" onclick="ES.popup.returnValue(document.getElementById('TextBox1').value)" value="OK" />
<input type="hidden" id="txtOldValue" runat="server" />
</form>
</body>
</html>
