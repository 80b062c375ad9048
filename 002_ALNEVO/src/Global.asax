<%@ Application Language="C#" Inherits="ALNEVO.Global" %>
