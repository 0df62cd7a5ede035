<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.prePrintOptions" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Print</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
</head>
<body>
<form id="Form1" runat="server">
<label><input type="checkbox" id="chkActive" /> Only the current sheet</label>
<input type="button" value="Print" onclick="window.parent.ES.book.print(document.getElementById('chkActive').checked)" />
<input type="button" value="Cancel" onclick="doCancel()" />
</form>
</body>
</html>
