<%@ Page Language="C#" AutoEventWireup="false" Inherits="EC.File.Page.File_edit" %>
