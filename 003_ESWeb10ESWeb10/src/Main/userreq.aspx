<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.main_userreq" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Registration</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/sys.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="panInfo" runat="server"></asp:Panel>
<asp:Label ID="lblInfo" runat="server"></asp:Label>
<asp:RadioButton ID="rdoOuter" runat="server" GroupName="kind" Text="" AutoPostBack="true" />
<asp:RadioButton ID="rdoInner" runat="server" GroupName="kind" Text="" AutoPostBack="true" />
<br />Name <asp:TextBox ID="txtName" runat="server" />
<asp:RequiredFieldValidator ID="rquName" runat="server" ControlToValidate="txtName" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:TextBox ID="txtfuncNameOld" runat="server" Visible="false" />
Login name <asp:TextBox ID="txtLogin" runat="server" />
<asp:RequiredFieldValidator ID="rquLogin" runat="server" ControlToValidate="txtLogin" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
Password <asp:TextBox ID="txtPwd" runat="server" TextMode="Password" />
<table><tr id="tCom" runat="server"><td>
Company <asp:TextBox ID="txtCompany" runat="server" />
<asp:RequiredFieldValidator ID="rquCom" runat="server" ControlToValidate="txtCompany" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
</td></tr></table>
<table><tr id="tAddr" runat="server"><td>
Address <asp:TextBox ID="txtAddress" runat="server" />
<asp:RequiredFieldValidator ID="rquAddr" runat="server" ControlToValidate="txtAddress" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
</td></tr></table>
<table><tr id="tZipCode" runat="server"><td>
Zip code <asp:TextBox ID="txtZipcode" runat="server" />
</td></tr></table>
<table><tr id="tTele" runat="server"><td>
Telephone <asp:TextBox ID="txtTelePhone" runat="server" />
<asp:RequiredFieldValidator ID="rquTele" runat="server" ControlToValidate="txtTelePhone" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
</td></tr></table>
<table><tr id="tDept" runat="server"><td>
Department <asp:TextBox ID="txtDept" runat="server" />
<input type="button" id="btnSelDept" runat="server" value="..." onclick="selectDept()" />
<asp:RequiredFieldValidator ID="rquDept" runat="server" ControlToValidate="txtDept" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
</td></tr></table>
Mobile phone <asp:TextBox ID="txtMobile" runat="server" />
E-mail <asp:TextBox ID="txtEmail" runat="server" />
<asp:RequiredFieldValidator ID="rquEmail" runat="server" ControlToValidate="txtEmail" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:RegularExpressionValidator ID="rguEmail" runat="server" ControlToValidate="txtEmail" ValidationExpression="^[^@\s]+@[^@\s]+$" ErrorMessage="Invalid e-mail address" Display="Dynamic">*</asp:RegularExpressionValidator>
<asp:TextBox ID="txtattribute" runat="server" Visible="false" />
<asp:Button ID="btnSubmit" runat="server" Text="Submit" />
<asp:Button ID="btnReset" runat="server" Text="Reset" CausesValidation="false" />
<asp:Button ID="btnBack" runat="server" Text="Back" CausesValidation="false" />
<asp:ValidationSummary ID="sumInfo" runat="server" />
<input type="hidden" id="hidDeptId" runat="server" />
</form>
</body>
</html>
