<%@ Page Language="C#" AutoEventWireup="false" Inherits="Chat_Server" ValidateRequest="false" %>
