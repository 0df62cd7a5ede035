<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.delFile" %>
