<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Main_head" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Head</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<iframe src="../Appfunc/currentMsg.aspx" scrolling="no" style="position:absolute;left:35%;top:0;width:300px;height:64px;border:0"></iframe>
<table style="width:100%"><tr>
<td><span id="loginInfo"><%= m_sLoginInfoForShow %></span></td>
<td style="text-align:right">
<div id="pnlMenuSys" runat="server" style="display:inline">
<a href="../sys/sysUsersSet.aspx" target="main">Users</a> |
<a href="../sys/sysTmpSet.aspx" target="main">Templates</a> |
<a href="../sys/DefinedUrl.aspx?sType=AddRs" target="main">Links</a> |
<a href="../Appfunc/log.aspx?type=1" target="main">Log</a> |
</div>
<div id="pnlOwn" runat="server" style="display:inline">
<a href="../Appfunc/styledesign.aspx" target="main">Grid style</a> |
<a href="../Appfunc/noticeList.aspx" target="main">Notices</a> |
<a href="#" onclick="return ES.signOut('../')">Sign out</a>
</div>
</td></tr>
<tr><td colspan="2"><pre id="versionInfo" style="margin:0;font-size:10px"><%= sShowInfo %></pre></td></tr>
</table>
</body>
</html>
