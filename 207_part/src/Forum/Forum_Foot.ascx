<%@ Control Language="C#" AutoEventWireup="false" Inherits="Forum_Foot" %>
<hr />
