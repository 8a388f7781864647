<%@ Page Language="C#" Inherits="System.Web.Mvc.ViewPage" %>
<html>
<head><title><%: ViewData["Title"] %></title></head>
<body>
    <h1><%: ViewData["Title"] %></h1>
    <p><%: ViewData["Message"] %></p>
    <p><%: Html.ActionLink("Customers", "Index", "Customers") %> | <%: Html.ActionLink("Orders", "Index", "Orders") %></p>
</body>
</html>
