<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.FileUpload" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Upload</title>
<link rel="stylesheet" href="../css/es.css" />
<script type="text/javascript" src="../js/es.js"></script>
<script type="text/javascript" src="../js/popup.js"></script>
</head>
<body>
<form id="UploadForm" runat="server" enctype="multipart/form-data">
<input type="file" id="File1" name="File1" runat="server" />
<input type="hidden" id="hidUrl" runat="server" />
<input type="hidden" id="ExtraParas" runat="server" />
<input type="hidden" id="hidFldId" runat="server" />
<input type="hidden" id="OpType" runat="server" />
<input type="button" value="Upload" onclick="ES.popup.upload()" />
<input type="button" value="Cancel" onclick="cancelUpload()" />
</form>
</body>
</html>
