<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Appfunc_rcFrame" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title>Records</title>
</head>
<frameset rows="34,*">
<frame name="rcHead" src="rcHead.aspx" scrolling="no" />
<frame name="rcMain" src="about:blank" />
</frameset>
</html>
