<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.openLink" %>
<!DOCTYPE html>
<html>
<body>
<form id="Form1" runat="server"></form>
</body>
</html>
