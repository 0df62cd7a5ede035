<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.popupList" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>List</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/popup.js"></script>
</head>
<body>
<form id="frmDataList" runat="server">
<asp:ScriptManager ID="ScriptManager1" runat="server" />
<table><tr><td id="tdSearch" runat="server"></td></tr></table>
<asp:TreeView ID="tv" runat="server" />
<table><tr><td id="tdImg" runat="server"></td></tr></table>
<asp:Panel ID="Panel1" runat="server"></asp:Panel>
<input type="button" id="btnOk" runat="server" value="OK" />
<input type="button" id="btnCancel" runat="server" onclick="doCancel()" value="Cancel" />
<asp:Button ID="btnSearch" runat="server" Text="Search" OnClientClick="return ES.popup.search();" />
<asp:UpdatePanel ID="UpdatePanel1" runat="server"><ContentTemplate>
Records: <asp:Label ID="lblRecordNum" runat="server" />
<asp:LinkButton ID="btnFirst" runat="server" OnCommand="PageChange" CommandArgument="first">First</asp:LinkButton>
<asp:Label ID="lblFirst" runat="server">First</asp:Label>
<asp:LinkButton ID="btnPre" runat="server" OnCommand="PageChange" CommandArgument="pre">Previous</asp:LinkButton>
<asp:Label ID="lblPre" runat="server">Previous</asp:Label>
<asp:LinkButton ID="btnNext" runat="server" OnCommand="PageChange" CommandArgument="next">Next</asp:LinkButton>
<asp:Label ID="lblNext" runat="server">Next</asp:Label>
<asp:LinkButton ID="btnLast" runat="server" OnCommand="PageChange" CommandArgument="last">Last</asp:LinkButton>
<asp:Label ID="lblLast" runat="server">Last</asp:Label>
Page <asp:Label ID="lblCurPage" runat="server" />
/ <asp:Label ID="lblPageNum" runat="server" />
<asp:TextBox ID="txtPageSize" runat="server" AutoPostBack="true" />
<asp:Label ID="Label1" runat="server"></asp:Label>
<asp:TextBox ID="txtCurPage" runat="server" Columns="3" />
<asp:Button ID="btnGo" runat="server" Text="Go" />
<asp:DataGrid ID="dtGrid" runat="server" AutoGenerateColumns="true" AllowSorting="true" OnSortCommand="dataGridSort"></asp:DataGrid>
<asp:HiddenField ID="hidCond" runat="server" />
</ContentTemplate></asp:UpdatePanel>
</form>
</body>
</html>
