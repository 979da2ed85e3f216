<%@ WebService Language="C#" Class="ASClass.SerZaltatro" %>
