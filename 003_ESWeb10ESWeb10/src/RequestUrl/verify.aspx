<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.RequestUrl_verify" %>
