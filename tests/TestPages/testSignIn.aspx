<%@ Page AutoEventWireup="false" Inherits="TestPages.TestSignIn" %>
