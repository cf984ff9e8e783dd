<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebSuite.AJAXEngine_GetItems" %>
