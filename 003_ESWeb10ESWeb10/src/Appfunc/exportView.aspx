<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.exportView" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Export</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/list.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:RadioButton ID="rdoXls" runat="server" GroupName="fmt" Text="Excel" />
<asp:RadioButton ID="rdoTxt" runat="server" GroupName="fmt" Text="Text" />
<asp:RadioButton ID="rdoCurrentPage" runat="server" GroupName="range" Text="This page" />
<asp:RadioButton ID="rdoAll" runat="server" GroupName="range" Text="All rows" />
<br /><label>Save to folder <input type="text" id="txtPath" runat="server" /></label>
<br /><label>File name <input type="text" id="txtFileName" runat="server" /></label>
<input type="button" id="tdOk" runat="server" value="OK" onclick="ES.exportView()" />
<table><tr><td id="message" runat="server"></td></tr></table>
</form>
</body>
</html>
