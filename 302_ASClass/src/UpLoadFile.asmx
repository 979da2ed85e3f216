<%@ WebService Language="C#" Class="ASClass.UpLoadFile" %>
