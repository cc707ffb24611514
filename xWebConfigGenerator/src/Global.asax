<%@ Application Inherits="xWebConfigGenerator.Global" %>
