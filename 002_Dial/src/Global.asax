<%@ Application Language="C#" Inherits="Dial.Global" %>
