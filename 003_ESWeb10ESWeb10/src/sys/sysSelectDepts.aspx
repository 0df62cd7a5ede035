<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysSelectDepts" %>
<%@ Register TagPrefix="iewc" Namespace="Microsoft.Web.UI.WebControls" Assembly="Microsoft.Web.UI.WebControls" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Departments</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/tree.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<iewc:TreeView ID="tvTreeView" runat="server" />
<input type="hidden" id="hidnoMulti" runat="server" />
<input type="button" value="OK" onclick="ES.returnDepts()" />
<input type="button" value="Cancel" onclick="doCancel()" />
</form>
</body>
</html>
