<%@ Page Language="C#" Inherits="System.Web.Mvc.ViewPage<Customer>" %>
<% Html.RenderPartial("CustomerDetailEdit"); %>
