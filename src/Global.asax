<%@ Application Language="vb" Inherits="WebApplication1.Global" %>
