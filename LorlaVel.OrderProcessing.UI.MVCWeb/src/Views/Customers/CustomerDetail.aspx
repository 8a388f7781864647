<%@ Page Language="C#" Inherits="System.Web.Mvc.ViewPage<Customer>" %>
<html>
<head><title><%: Model.Name %></title></head>
<body>
    <h1><%: Model.Name %></h1>
    <p>Email: <%: Model.Email %></p>
    <p>Address: <%: Model.Address.Street %>, <%: Model.Address.City %>, <%: Model.Address.County %>, <%: Model.Address.PostCode %></p>
    <p><%: Html.ActionLink("Edit", "Edit", new { id = Model.Id }) %> | <%: Html.ActionLink("Customers", "Index") %></p>
</body>
</html>
