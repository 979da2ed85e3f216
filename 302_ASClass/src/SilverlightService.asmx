<%@ WebService Language="C#" Class="ASClass.SilverlightService" %>
