<%@ Page Language="C#" Inherits="System.Web.Mvc.ViewPage" %>
<html>
<head><title>Place an order</title></head>
<body>
    <h1>Place an order</h1>
    <%: Html.ValidationSummary() %>
    <form method="post" action="<%: Url.Action("Add") %>">
        <p>Customer: <%: Html.DropDownList("Customers") %></p>
        <p>Products: <%: Html.ListBox("Products") %></p>
        <input type="submit" value="Place order" />
    </form>
    <p><%: Html.ActionLink("Orders", "Index") %></p>
</body>
</html>
