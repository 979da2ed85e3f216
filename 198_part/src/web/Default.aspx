<%@ Page Language="C#" AutoEventWireup="false" EnableSessionState="false" Inherits="Web_DotNetPage_Default" %>
