<%@ Page Language="C#" Inherits="System.Web.Mvc.ViewPage<IEnumerable<Customer>>" %>
<html>
<head><title>Customers</title></head>
<body>
    <h1>Customers</h1>
    <ul>
    <% foreach (Customer customer in Model) { %>
        <li><%: Html.ActionLink(customer.Name, "Details", new { id = customer.Id }) %></li>
    <% } %>
    </ul>
    <p><%: Html.ActionLink("Add a customer", "Add") %> | <%: Html.ActionLink("Home", "Index", "Home") %></p>
</body>
</html>
