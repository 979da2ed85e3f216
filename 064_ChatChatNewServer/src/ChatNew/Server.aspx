<%@ Page Language="C#" Inherits="Chat.ChatNew.Server.Server" ValidateRequest="false" %>
