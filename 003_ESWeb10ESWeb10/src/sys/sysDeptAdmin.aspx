<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysDeptAdmin" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Department administrators</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
Department <input type="text" id="txtName" runat="server" />
<div id="divRoles" runat="server"></div>
<asp:DataGrid ID="grd" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn><ItemTemplate> <asp:CheckBox ID="chkUser" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate> <asp:Label ID="lblId" runat="server" Text='<%# Eval("id") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="name" HeaderText="Name" />
<asp:BoundColumn DataField="dept" HeaderText="Department" />
</Columns>
</asp:DataGrid>
<asp:Button ID="btnOk" runat="server" Text="OK" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" />
</form>
</body>
</html>
