<%@ Page Language="C#" AutoEventWireup="false" Inherits="ProcessMail_ProcessFileShow" %>
