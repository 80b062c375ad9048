<%@ WebService Language="C#" Class="ALNEVO.LISService" %>
