<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_preSave" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Save</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/book.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<input type="button" id="btnSave" runat="server" value="Save" />
<asp:Panel ID="PanelGen" runat="server"></asp:Panel>
<asp:TextBox ID="txtRtId" runat="server" />
<asp:TextBox ID="txtUserName" runat="server" />
<asp:Panel ID="PanelTime" runat="server"></asp:Panel>
<asp:TextBox ID="txtTimeDesc" runat="server" />
<asp:Panel ID="PanelWf" runat="server"></asp:Panel>
<asp:DataGrid ID="GridUser" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:BoundColumn DataField="fld0" />
<asp:TemplateColumn><ItemTemplate><input type="hidden" id="txtTId" runat="server" /><input type="hidden" id="txtUser" runat="server" /><asp:TextBox ID="txtUserName" runat="server" ReadOnly="true" /><input type="button" id="btnSelect" runat="server" value="..." /></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<input type="hidden" id="hidMbHasNextTask" runat="server" />
</form>
</body>
</html>
