<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.ShowSelectRoles" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Roles</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:ListBox ID="lstRoles" runat="server" SelectionMode="Multiple" Rows="12" />
<input type="button" id="btnRight" runat="server" onclick="moveItems('lstRoles','lstSelRoles',false)" value="&gt;" />
<input type="button" id="btnLeft" runat="server" onclick="moveItems('lstSelRoles','lstRoles',false)" value="&lt;" />
<input type="button" id="btnAllRight" runat="server" onclick="moveItems('lstRoles','lstSelRoles',true)" value="&gt;&gt;" />
<input type="button" id="btnAllLeft" runat="server" onclick="moveItems('lstSelRoles','lstRoles',true)" value="&lt;&lt;" />
<asp:ListBox ID="lstSelRoles" runat="server" SelectionMode="Multiple" Rows="12" />
<input type="button" value="OK" onclick="ES.returnList('lstSelRoles')" />
<input type="button" value="Cancel" onclick="doCancel()" />
</form>
</body>
</html>
