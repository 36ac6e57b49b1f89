<%@ Application Codebehind="Global.asax.vb" Inherits="BackofficeValdevioVending.MvcApplication" Language="VB" %>
