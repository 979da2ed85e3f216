<%@ Page Language="C#" Inherits="SMS_doSend" AutoEventWireup="false" ContentType="text/html; charset=utf-8" %>
