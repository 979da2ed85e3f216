<%@ Control Language="C#" AutoEventWireup="false" Inherits="Web_Control_GazDefl" %>
