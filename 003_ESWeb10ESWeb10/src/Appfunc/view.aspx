<%@ Page AutoEventWireup="false" Inherits="GardaLia.GardaLia.Appfunc_view" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>View</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/list.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:LinkButton ID="btnGotoCond" runat="server">Conditions</asp:LinkButton>
<div id="export" runat="server"><a href="#" onclick="ES.openDialog('exportView.aspx', '40%', '40%'); return false;">Export</a></div>
<asp:Label ID="lbl1" runat="server"></asp:Label>
<asp:DataGrid ID="dbGrid1" runat="server" AutoGenerateColumns="true" AllowSorting="true" OnSortCommand="dataGridSort"></asp:DataGrid>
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
<asp:HiddenField ID="hidEportPara" runat="server" />
</form>
</body>
</html>
