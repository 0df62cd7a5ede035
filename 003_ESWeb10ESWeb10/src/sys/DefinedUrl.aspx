<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.DefinedUrl" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Links</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
Class <asp:TextBox ID="txtRtClass" runat="server" onchange="setUrlClass(this)" />
Name <asp:TextBox ID="txtUrlName" runat="server" />
Address <asp:TextBox ID="txtUrlPath" runat="server" />
<asp:DataGrid ID="grd" runat="server" AutoGenerateColumns="true" EnableViewState="false" />
<br />Description <asp:TextBox ID="txtUrlDes" runat="server" />
shown <asp:DropDownList ID="cboIsView" runat="server" />
in a new window <asp:DropDownList ID="cboIsOpen" runat="server" />
<br />Roles <div id="divRoles" runat="server" style="display:inline"></div>
<input type="button" value="Roles..." onclick="selectRoles()" />
<asp:Button ID="btnSave" runat="server" Text="Save" />
<input type="button" id="cmdClear" runat="server" value="Clear" onclick="clearUrlData()" />
<input type="hidden" id="hidRtClass" runat="server" />
<input type="hidden" id="hidsType" runat="server" />
<input type="hidden" id="hidLinkid" runat="server" />
<input type="hidden" id="hidDridCurPage" runat="server" />
<input type="hidden" id="hidDridSortExp" runat="server" />
<input type="hidden" id="hidRoleIds" runat="server" />
<input type="hidden" id="hidRoleNames" runat="server" />
<input type="hidden" id="hidDeptIds" runat="server" />
<input type="hidden" id="hidDeptNames" runat="server" />
<input type="hidden" id="hidRoles" runat="server" />
<input type="hidden" id="hidDepts" runat="server" />
<input type="hidden" id="hidTmpClassId" runat="server" />
</form>
</body>
</html>
