<%@ Page Language="C#" AutoEventWireup="false" Inherits="soacsharp_MailExtOpen" %>
