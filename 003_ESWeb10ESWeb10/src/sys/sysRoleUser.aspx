<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysRoleUser" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Role members</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<input type="text" id="txtName" runat="server" />
<span id="lblCount" runat="server"></span>
<asp:CheckBox ID="chkAll" runat="server" Text="All" />
<div id="divUsers" runat="server"></div>
<asp:DataGrid ID="grd" runat="server" AutoGenerateColumns="true" EnableViewState="false">
<Columns>
<asp:TemplateColumn><ItemTemplate> <input type="checkbox" id="chkUser" runat="server" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnOk" runat="server" Text="OK" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" />
<asp:LinkButton ID="refreshSelf" runat="server">refreshSelf</asp:LinkButton>
<input type="hidden" id="hidBuiltIn" runat="server" />
<input type="hidden" id="hidAclUsers" runat="server" />
<input type="hidden" id="hidIsOuter" runat="server" />
</form>
</body>
</html>
