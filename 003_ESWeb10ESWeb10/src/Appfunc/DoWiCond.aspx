<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_DoWiCond" %>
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
<asp:Button ID="btnQry" runat="server" Text="Query" />
<table id="Table1" runat="server"><tr><td></td></tr></table>
<asp:RadioButton ID="rboAll" runat="server" GroupName="cond" Text="All" onclick="enableDates(false)" />
<asp:RadioButton ID="rboCond" runat="server" GroupName="cond" Text="From" onclick="enableDates(true)" />
<asp:TextBox ID="txtStartDate" runat="server" />
<asp:Image ID="imgStart" runat="server" /> to
<asp:TextBox ID="txtEndDate" runat="server" />
<asp:Image ID="imgEnd" runat="server" />
</form>
</body>
</html>
