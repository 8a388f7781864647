<%@ Page Language="C#" Inherits="System.Web.Mvc.ViewPage<IEnumerable<Order>>" %>
<html>
<head><title>Orders</title></head>
<body>
    <h1>Orders</h1>
    <form method="post" action="<%: Url.Action("Index") %>">
        <%: Html.DropDownList("OrderStatus") %> <input type="submit" value="Show" />
    </form>
    <table>
        <tr><th>Date</th><th>Customer</th><th>Status</th><th></th></tr>
    <% foreach (Order order in Model) { %>
        <tr><td><%: order.OrderDate %></td><td><%: order.Customer.Name %></td><td><%: order.Status %></td>
            <td><%: Html.ActionLink("Details", "Details", new { id = order.Id }) %></td></tr>
    <% } %>
    </table>
    <p><%: Html.ActionLink("Place an order", "Add") %> | <%: Html.ActionLink("Home", "Index", "Home") %></p>
</body>
</html>
