<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysUsersSet" %>
<%@ Register TagPrefix="iewc" Namespace="Microsoft.Web.UI.WebControls" Assembly="Microsoft.Web.UI.WebControls" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Users</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<input type="button" value="New department" onclick="ES.deptDialog('new')" />
<input type="button" value="Rename" onclick="ES.deptDialog('rename')" />
<input type="button" value="Administrators" onclick="ES.deptDialog('admin')" />
<iewc:TreeView ID="tvTreeView" runat="server" AutoPostBack="true" />
<iframe id="frmGrd" name="frmGrd" runat="server" frameborder="0" style="width:100%;height:100%"></iframe>
</form>
</body>
</html>
