<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Scratch" %>
<%@ Register TagPrefix="iewc" Namespace="Microsoft.Web.UI.WebControls" Assembly="Microsoft.Web.UI.WebControls" %>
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
<input type="hidden" id="txtOldValue" runat="server" />
<iewc:TreeView ID="tvTreeView" runat="server" />
<asp:TextBox ID="TextBox1" runat="server" />
<asp:Button ID="btnOK" runat="server" Text="OK" OnClientClick="ES.popup.returnValue(document.getElementById('TextBox1').value);return false;" />
</form>
</body>
</html>
