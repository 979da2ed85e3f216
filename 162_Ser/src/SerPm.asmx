<%@ WebService Language="C#" Class="Ser.SerPm" %>
