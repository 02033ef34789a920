<%@ Application Language="C#" Inherits="LORSANIX.Global" %>
