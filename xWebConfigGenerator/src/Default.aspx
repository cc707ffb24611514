<%@ Page Language="C#" AutoEventWireup="false" Inherits="xWebConfigGenerator.WebConfigGeneratorPage" %>
