<%@ Application Codebehind="Global.asax.cs" Inherits="CITAD.Web.Global" Language="C#" %>
