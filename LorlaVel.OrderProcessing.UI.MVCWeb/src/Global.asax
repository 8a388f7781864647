<%@ Application Inherits="LorlaVel.OrderProcessing.UI.MVCWeb.MvcApplication" Language="C#" %>
