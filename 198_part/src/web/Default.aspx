<%@ Page Language="C#" AutoEventWireup="false" Inherits="Web_DotNetPage_Default" %>
