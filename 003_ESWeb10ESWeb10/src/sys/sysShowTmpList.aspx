<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysShowTmpList" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Templates</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/list.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:DataGrid ID="grd" runat="server" AutoGenerateColumns="true" AllowSorting="true" OnSortCommand="dataGridSort"></asp:DataGrid>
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
<asp:TextBox ID="txtCurPage" runat="server" Columns="3" />
<asp:Button ID="btnGo" runat="server" Text="Go" />
<asp:LinkButton ID="refreshSelf" runat="server">refreshSelf</asp:LinkButton>
</form>
</body>
</html>
