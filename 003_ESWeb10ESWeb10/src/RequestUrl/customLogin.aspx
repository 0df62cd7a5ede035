<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.RequestUrl_customLogin" %>
<!DOCTYPE html>
<html>
<body>
<form id="Form1" runat="server"></form>
</body>
</html>
