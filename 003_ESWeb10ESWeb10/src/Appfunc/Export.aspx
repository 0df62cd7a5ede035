<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Export" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Export</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/book.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<input type="text" id="txtPath" runat="server" />
<asp:CheckBox ID="chkName" runat="server" Text="" />
<asp:CheckBox ID="chkDate" runat="server" Text="" />
<asp:CheckBox ID="chkFiller" runat="server" Text="" />
<asp:CheckBox ID="chkNo" runat="server" Text="" />
<asp:CheckBox ID="chkProtect" runat="server" Text="" />
<input type="hidden" id="hidRtId" runat="server" />
<input type="button" id="tdOk" runat="server" value="OK" onclick="ES.book.exportFile()" />
<input type="button" value="Close" onclick="doCancel()" />
<table><tr><td id="message" runat="server"></td></tr></table>
</form>
</body>
</html>
