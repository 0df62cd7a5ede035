<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.main_userreqN" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Registration</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<asp:Panel ID="panInfo" runat="server"></asp:Panel>
<asp:Label ID="lblInfo" runat="server"></asp:Label>
First name <asp:TextBox ID="txtFName" runat="server" />
Last name <asp:TextBox ID="txtLName" runat="server" />
Name <asp:TextBox ID="txtName" runat="server" />
<asp:RequiredFieldValidator ID="rquName" runat="server" ControlToValidate="txtName" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
<asp:TextBox ID="txtfuncNameOld" runat="server" Visible="false" />
Login name <asp:TextBox ID="txtLogin" runat="server" />
<asp:RequiredFieldValidator ID="rquLogin" runat="server" ControlToValidate="txtLogin" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
Password <asp:TextBox ID="txtPwd" runat="server" TextMode="Password" />
<asp:TextBox ID="txtPwdAgain" runat="server" TextMode="Password" Visible="false" />
Mobile phone <asp:TextBox ID="txtMobile" runat="server" />
E-mail <asp:TextBox ID="txtEmail" runat="server" />
<asp:TextBox ID="txtattribute" runat="server" Visible="false" />
<asp:Button ID="btnSubmit" runat="server" Text="Submit" />
<asp:Button ID="btnReset" runat="server" Text="Reset" CausesValidation="false" />
<asp:Button ID="btnBack" runat="server" Text="Back" CausesValidation="false" />
<asp:ValidationSummary ID="sumInfo" runat="server" />
<input type="hidden" id="hidDeptId" runat="server" />
</form>
</body>
</html>
