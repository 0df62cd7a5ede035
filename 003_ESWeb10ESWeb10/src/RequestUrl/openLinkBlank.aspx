<%@ Page AutoEventWireup="false" Inherits="ESWeb10.RequestUrl_openLinkBlank" %>
