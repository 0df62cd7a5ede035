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
<input type="button" id="btnAddRole" runat="server" value="Add role" onclick="ES.aclAdd(0)" />
<input type="button" id="btnAddUser" runat="server" value="Add user" onclick="ES.aclAdd(1)" />
<input type="button" id="btnDelItem" runat="server" value="Remove" onclick="ES.aclRemove()" />
<input type="button" id="btnAcl" runat="server" value="Rights" onclick="ES.aclShow()" />
<input type="button" id="btnSave" runat="server" value="Save" onclick="saveAcl()" />
<input type="button" id="btnCancel" runat="server" value="Cancel" onclick="doCancel()" />
<div id="divRights" style="display:none" onchange="ES.aclToRow(event)">
<table><tr><td id="tdTab1" runat="server" style="font-weight:bold" onclick="ES.aclTab(1)"><span id="lblTab1" runat="server">Read scope</span></td>
<td id="tdTab2" runat="server" onclick="ES.aclTab(2)"><span id="lblTab2" runat="server">Hidden fields</span></td>
<td id="tdTab3" runat="server" onclick="ES.aclTab(3)"><span id="lblTab3" runat="server">Editable fields</span></td></tr></table>
<div id="tab1" runat="server">
<select id="selReadScope" runat="server"></select>
<asp:CheckBox ID="chkSelf" runat="server" Text="Records of processes taken part in" />
<asp:CheckBox ID="chkBySub" runat="server" Text="Records filled by subordinates" />
<br />By fields:
<asp:CheckBox ID="chkFld1" runat="server" Text="" />
<select id="selFld1" runat="server"></select>
<asp:CheckBox ID="chkFld2" runat="server" Text="" />
<select id="selFld2" runat="server"></select>
<asp:CheckBox ID="chkFld3" runat="server" Text="" />
<select id="selFld3" runat="server"></select>
<asp:CheckBox ID="chkFld4" runat="server" Text="" />
<select id="selFld4" runat="server"></select>
<br /><asp:CheckBox ID="chkFld5" runat="server" Text="Special rights" />
<input type="text" id="txtDesc" runat="server" />
</div>
<div id="tab2" runat="server">
<select id="selhideScope" runat="server"></select>
<div id="divSelFld" runat="server"><iewc:TreeView ID="tvTreeView" runat="server" /></div>
</div>
<div id="tab3" runat="server">
<select id="selScope" runat="server"></select>
<asp:CheckBox ID="chkOnlySelf" runat="server" Text="Update own records only" />
<div id="divFld" runat="server"><iewc:TreeView ID="tv2" runat="server" /></div>
</div>
</div>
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
