<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_noticeList" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Notices</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="form1" runat="server">
<asp:Panel ID="pList" runat="server"></asp:Panel>
<asp:Panel ID="pnlNoticeList" runat="server"></asp:Panel>
<asp:Label ID="lblNotice" runat="server"></asp:Label>
</form>
</body>
</html>
