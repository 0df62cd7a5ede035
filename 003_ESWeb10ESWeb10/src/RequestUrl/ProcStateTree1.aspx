<%@ Page AutoEventWireup="false" Inherits="ESWeb10.ESWeb10.ProcStateTree1" %>
