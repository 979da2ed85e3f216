<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_XMLHTTP" %>
