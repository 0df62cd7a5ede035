<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.sysDept" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Department</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
Number <input type="text" id="txtNo" runat="server" />
<br />Name <input type="text" id="txtName" runat="server" />
<br />Parent <input type="text" id="txtSuperDept" runat="server" />
<input type="button" id="btnSelectDept" runat="server" value="..." />
<br /><asp:CheckBox ID="chkOrg" runat="server" Text="Organisation" />
<br />
<asp:Button ID="btnOk" runat="server" Text="OK" />
<asp:Button ID="btnCancel" runat="server" Text="Cancel" />
<input type="hidden" id="hidSuperId" runat="server" />
<input type="hidden" id="hidIsOuter" runat="server" />
</form>
</body>
</html>
