<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysTmpDesigner" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Designers</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<select id="selTmpName" runat="server"></select>
<div id="divList" runat="server"></div>
<asp:DataGrid ID="grd" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn><ItemTemplate> <asp:Label ID="lblId" runat="server" Text='<%# Eval("userId") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate> <asp:Label ID="lblName" runat="server" Text='<%# Eval("dgn") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Designer"><ItemTemplate> <asp:CheckBox ID="chkDesigner" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Read"><ItemTemplate> <asp:CheckBox ID="chkRead" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Write"><ItemTemplate> <asp:CheckBox ID="chkWrite" runat="server" /></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn HeaderText="Map"><ItemTemplate> <asp:CheckBox ID="chkMap" runat="server" /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button ID="btnOk" runat="server" Text="OK" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" />
</form>
</body>
</html>
