<%@ Page Language="C#" AutoEventWireup="false" Inherits="File_RcyBinOP" %>
