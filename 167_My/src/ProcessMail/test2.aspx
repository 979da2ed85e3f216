<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_Test2" %>
