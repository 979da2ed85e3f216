<%@ Page Language="C#" AutoEventWireup="false" Inherits="Web_getImgData" %>
