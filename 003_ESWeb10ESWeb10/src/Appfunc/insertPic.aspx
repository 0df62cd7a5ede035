<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.insertPic" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Picture</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server" enctype="multipart/form-data">
<input type="file" id="myFile" name="myFile" runat="server" />
<asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="myFile" ErrorMessage="Required" Display="Dynamic">*</asp:RequiredFieldValidator>
</form>
</body>
</html>
