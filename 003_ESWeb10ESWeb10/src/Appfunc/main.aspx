<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Main1" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Form</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/book.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<table><tr id="trEditorBar" runat="server"><td>
<button type="button" id="btnInsertRow" runat="server">Insert row</button>
<button type="button" id="btnInsertCol" runat="server">Insert column</button>
<button type="button" id="btnDelRow" runat="server">Delete row</button>
<button type="button" id="btnDelCol" runat="server">Delete column</button>
</td></tr></table>
<div id="divAppToolBar" runat="server"></div>
<asp:Panel ID="PanelTotal" runat="server"></asp:Panel>
<table cellspacing="0" cellpadding="0"><tr>
<td><table cellspacing="0" cellpadding="0"><tr id="trSheetsPos" runat="server"></tr></table></td>
<td><table cellspacing="0" cellpadding="0"><tr id="trSheets" runat="server"></tr></table></td>
</tr></table>
<asp:Panel ID="divRules" runat="server">
<asp:DataGrid ID="GridRules" runat="server" AutoGenerateColumns="false">
<Columns>
<asp:TemplateColumn><HeaderTemplate><a id="aSelect" runat="server">all</a></HeaderTemplate><ItemTemplate><input type="checkbox" id="C" runat="server" /><input type="hidden" id="hidId" runat="server" value='<%# Eval("Id") %>' /></ItemTemplate></asp:TemplateColumn>
<asp:BoundColumn DataField="Name" />
</Columns>
</asp:DataGrid>
</asp:Panel>
<input type="hidden" id="txtCurSheet" runat="server" />
<input type="hidden" id="txtCurBtn" runat="server" />
<input type="hidden" id="hidCurR" runat="server" />
<input type="hidden" id="hidCurC" runat="server" />
<input type="hidden" id="hidNumIns" runat="server" />
<input type="hidden" id="hidNumDel" runat="server" />
<input type="hidden" id="hidInputVars" runat="server" />
<input type="hidden" id="hidInputs" runat="server" />
<input type="hidden" id="hidSelRules" runat="server" />
<input type="hidden" id="hidCssFile1" runat="server" />
<input type="hidden" id="hidCssFile" runat="server" />
<input type="hidden" id="hidClickedBtnSave" runat="server" />
</form>
</body>
</html>
