<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.selUser1" %>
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
<asp:Label ID="Label1" runat="server"></asp:Label>
<asp:DropDownList ID="cboDR" runat="server" AutoPostBack="true" />
<div onclick="if (event.target.type == 'checkbox') showSelUsers()"><iewc:TreeView ID="tvTreeView" runat="server" /></div>
<asp:DropDownList ID="cboDept" runat="server" onchange="showSelUsers()" />
<div id="igrid" runat="server"><iframe id="frmUsers" frameborder="0" style="width:200px;height:220px"></iframe></div>
<input type="button" value="&gt;" onclick="addSelUsers()" />
<input type="button" value="&lt;" onclick="removeSelUsers()" />
<asp:ListBox ID="lstSelUsers" runat="server" SelectionMode="Multiple" Rows="12" />
<input type="hidden" id="hidselUser" runat="server" />
<input type="hidden" id="hidselIds" runat="server" />
<input type="hidden" id="hidUsers" runat="server" />
<input type="hidden" id="hidIds" runat="server" />
<input type="hidden" id="hidDepts" runat="server" />
<input type="hidden" id="hidRoles" runat="server" />
<input type="hidden" id="hidExceptCom" runat="server" />
<input type="hidden" id="hidrtId" runat="server" />
<input type="hidden" id="hidAssignedUsers" runat="server" />
<asp:Button ID="btnOK" runat="server" OnClientClick="return ES.returnList('lstSelUsers');" Text="OK" />
</form>
</body>
</html>
