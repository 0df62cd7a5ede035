<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.Main_FrameSet" %>
<!DOCTYPE html>
<html>
<head>
<meta charset="utf-8" />
<title><%= message %></title>
</head>
<frameset rows="64,*">
<frame name="topFrame" src="head.aspx" scrolling="no" />
<frameset cols="230,*">
<frame name="leftFrame" src="left_begin.aspx" />
<frame name="main" src="todolist.aspx" />
</frameset>
</frameset>
</html>
