<%@ Application Codebehind="Global.asax.vb" Inherits="WebChartProject.Global" %>
