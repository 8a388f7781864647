<%@ Page Language="C#" Inherits="System.Web.Mvc.ViewPage<Customer>" %>
<html>
<head><title>Customer</title></head>
<body>
    <h1>Customer</h1>
    <%: Html.ValidationSummary() %>
    <form method="post">
        <p>Name: <%: Html.TextBox("Name", Model.Name) %></p>
        <p>Email: <%: Html.TextBox("Email", Model.Email) %></p>
        <p>Street: <%: Html.TextBox("Street", Model.Address.Street) %></p>
        <p>City: <%: Html.TextBox("City", Model.Address.City) %></p>
        <p>County: <%: Html.TextBox("County", Model.Address.County) %></p>
        <p>Post code: <%: Html.TextBox("PostCode", Model.Address.PostCode) %></p>
        <input type="submit" value="Save" />
    </form>
    <p><%: Html.ActionLink("Customers", "Index") %></p>
</body>
</html>
