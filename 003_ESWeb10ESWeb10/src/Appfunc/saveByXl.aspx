<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_saveByXl" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Save by Excel</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<input type="hidden" id="txtConnId" runat="server" />
<input type="hidden" id="txtUserId" runat="server" />
<input type="hidden" id="hidK" runat="server" />
<input type="hidden" id="hidBookXml" runat="server" />
<input type="hidden" id="hidFsXml0" runat="server" />
<input type="hidden" id="hidFsXml" runat="server" />
<asp:Label ID="l1" runat="server"></asp:Label>
<asp:Label ID="l2" runat="server"></asp:Label>
<asp:LinkButton ID="btnNewFile" runat="server">New file</asp:LinkButton>
<asp:Label ID="l3" runat="server"></asp:Label>
<asp:Label ID="l4" runat="server"></asp:Label>
<asp:Label ID="l5" runat="server"></asp:Label>
<input type="hidden" id="hidUrl1" runat="server" />
</form>
</body>
</html>
