<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysTmpSet" %>
<%@ Register TagPrefix="iewc" Namespace="Microsoft.Web.UI.WebControls" Assembly="Microsoft.Web.UI.WebControls" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Templates</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<table style="width:100%;height:95%"><tr>
<td style="width:220px;vertical-align:top"><iewc:TreeView ID="tvTreeView" runat="server" AutoPostBack="true" /></td>
<td style="vertical-align:top">
<input type="button" value="Rights" onclick="ES.tmpDialog('sysTmpAuth.aspx')" />
<input type="button" value="Designers" onclick="ES.tmpDialog('sysTmpDesigner.aspx')" />
<iframe id="frmGrd" name="frmGrd" runat="server" frameborder="0" style="width:100%;height:90%"></iframe>
</td></tr></table>
</form>
</body>
</html>
