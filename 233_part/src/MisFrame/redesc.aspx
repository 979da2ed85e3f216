<%@ Page Language="C#" AutoEventWireup="false" Inherits="Def_ReDesc" %>
