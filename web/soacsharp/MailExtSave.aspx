<%@ Page Language="C#" AutoEventWireup="false" Inherits="soacsharp_MailExtSave" %>
<%-- The document control's SaveDocURL: it posts the edited attachment here and reads the answer (written). --%>
