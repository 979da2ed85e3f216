<%@ Page Language="C#" AutoEventWireup="false" Inherits="FileBox_Download" %>
