<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysTmpAuth" %>
<%@ Register TagPrefix="iewc" Namespace="Microsoft.Web.UI.WebControls" Assembly="Microsoft.Web.UI.WebControls" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Template rights</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:CheckBox ID="chkAll" runat="server" Text="All" />
<select id="selFld" runat="server"></select>
<div id="divAcl" runat="server"></div>
<table><tr><td id="tdTab1" runat="server"></td></tr></table>
<span id="lblTab1" runat="server"></span>
<table><tr><td id="tdTab2" runat="server"></td></tr></table>
<span id="lblTab2" runat="server"></span>
<table><tr><td id="tdTab3" runat="server"></td></tr></table>
<span id="lblTab3" runat="server"></span>
<div id="tab1" runat="server"></div>
<select id="selReadScope" runat="server"></select>
<asp:CheckBox ID="chkSelf" runat="server" Text="" />
<asp:CheckBox ID="chkBySub" runat="server" Text="" />
<asp:CheckBox ID="chkFld1" runat="server" Text="" />
<select id="selFld1" runat="server"></select>
<asp:CheckBox ID="chkFld2" runat="server" Text="" />
<select id="selFld2" runat="server"></select>
<asp:CheckBox ID="chkFld3" runat="server" Text="" />
<select id="selFld3" runat="server"></select>
<asp:CheckBox ID="chkFld4" runat="server" Text="" />
<select id="selFld4" runat="server"></select>
<asp:CheckBox ID="chkFld5" runat="server" Text="" />
<input type="text" id="txtDesc" runat="server" />
<div id="tab2" runat="server"></div>
<select id="selhideScope" runat="server"></select>
<div id="divSelFld" runat="server"></div>
<iewc:TreeView ID="tvTreeView" runat="server" />
<div id="tab3" runat="server"></div>
<select id="selScope" runat="server"></select>
<asp:CheckBox ID="chkOnlySelf" runat="server" Text="" />
<div id="divFld" runat="server"></div>
<iewc:TreeView ID="tv2" runat="server" />
<input type="button" id="btnAddRole" runat="server" value="Add role" />
<input type="button" id="btnAddUser" runat="server" value="Add user" />
<input type="button" id="btnDelItem" runat="server" value="Remove" />
<input type="button" id="btnAcl" runat="server" value="Rights" />
<input type="button" id="btnSave" runat="server" value="Save" onclick="saveAcl()" />
<input type="button" id="btnCancel" runat="server" value="Cancel" onclick="doCancel()" />
<asp:LinkButton ID="linkSave" runat="server">linkSave</asp:LinkButton>
<input type="hidden" id="hidRoleIds" runat="server" />
<input type="hidden" id="hidRoleNames" runat="server" />
<input type="hidden" id="hidData" runat="server" />
<input type="hidden" id="hidRtId" runat="server" />
<input type="hidden" id="hidRtName" runat="server" />
<input type="hidden" id="hidIsOuter" runat="server" />
</form>
</body>
</html>
