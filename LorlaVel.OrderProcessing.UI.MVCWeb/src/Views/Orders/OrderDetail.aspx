<%@ Page Language="C#" Inherits="System.Web.Mvc.ViewPage<Order>" %>
<html>
<head><title>Order</title></head>
<body>
    <h1>Order of <%: Model.OrderDate %></h1>
    <p>Customer: <%: Model.Customer.Name %></p>
    <p>Despatch address: <%: Model.DespatchAddress.Street %>, <%: Model.DespatchAddress.City %>, <%: Model.DespatchAddress.County %>, <%: Model.DespatchAddress.PostCode %></p>
    <table>
        <tr><th>Product</th><th>Qty</th><th>Price</th><th>In stock</th></tr>
    <% foreach (Item item in Model.Items) { %>
        <tr><td><%: item.Product.Name %></td><td><%: item.Qty %></td><td><%: item.Price %></td><td><%: item.Product.Stock %></td></tr>
    <% } %>
    </table>
    <p>Status: <%: Model.Status %> <%: Model.ShippedDate %></p>
    <p><%: Html.ActionLink("Process", "Process", new { id = Model.Id }) %> | <%: Html.ActionLink("Cancel", "Cancel", new { id = Model.Id }) %> | <%: Html.ActionLink("Orders", "Index") %></p>
</body>
</html>
