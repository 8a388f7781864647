/*
 * Drives the running web application over HTTP and checks the HTML it returns. The set-up fixture
 * runs web.sh before and after the tests in this namespace. All the tests share one app and one
 * MySQL database, so each test makes its own customers and products with distinct names. Helpers
 * post forms, add customers through the add page, put products straight into the database and
 * place orders. The tests chain these helpers to follow a customer or an order from creation to
 * its pages.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Text.RegularExpressions;
using MySqlConnector;
using NUnit.Framework;

namespace LorlaVel.OrderProcessing.UI.MVCWeb.Tests
{
    // Starts the built web application with web.sh, as the README does, and stops it after the tests.
    [SetUpFixture]
    public class WebApplication
    {
        [OneTimeSetUp]
        public void Start() { Run("start"); }

        [OneTimeTearDown]
        public void Stop() { Run("stop"); }

        private static void Run(string command)
        {
            // The script is four directories above the test output directory. A non-zero exit
            // fails the whole fixture.
            string script = Path.Combine(TestContext.CurrentContext.TestDirectory, "../../../../web.sh");
            using (Process p = Process.Start(new ProcessStartInfo("bash", script + " " + command) { UseShellExecute = false }))
            {
                p.WaitForExit();
                Assert.AreEqual(0, p.ExitCode, "web.sh " + command);
            }
        }
    }

    public class WebJobsTests
    {
        /// <summary>
        /// Redirects are not followed, so the 302 from a successful save and its Location header
        /// stay visible. AddCustomer reads the new id from that header.
        /// </summary>
        private static readonly HttpClient Client = new HttpClient(new HttpClientHandler { AllowAutoRedirect = false }) { BaseAddress = new Uri("http://127.0.0.1:8080") };

        private static string Get(string path)
        {
            // This blocks on the task. A non-success status makes GetStringAsync fail, so the test
            // fails with an AggregateException.
            return Client.GetStringAsync(path).Result;
        }

        private static HttpResponseMessage Post(string path, params string[] namesAndValues)
        {
            var fields = new List<KeyValuePair<string, string>>();
            // Arguments alternate name and value: ("Name", "A", "City", "B") gives two fields. An
            // odd count reads past the end at i + 1. Repeated names are kept, which is how
            // PlaceOrder sends several Products.
            for (int i = 0; i < namesAndValues.Length; i += 2)
                fields.Add(new KeyValuePair<string, string>(namesAndValues[i], namesAndValues[i + 1]));
            // The status is not checked here; callers assert it or read the body.
            return Client.PostAsync(path, new FormUrlEncodedContent(fields)).Result;
        }

        private static HttpResponseMessage PostCustomer(string path, string name, string street)
        {
            // Only the name and the street vary, so a test can break the name rule or the address
            // by passing an empty value.
            return Post(path, "Name", name, "Email", "web@example.com", "Street", street, "City", "Hull", "County", "East Riding", "PostCode", "HU1 1AA");
        }

        private static string AddCustomer(string name)
        {
            HttpResponseMessage response = PostCustomer("/Customers/Add", name, "1 Web Street");
            Assert.AreEqual(HttpStatusCode.Found, response.StatusCode);
            // A Location of /Customers/Details/<id> leaves only the id.
            return response.Headers.Location.OriginalString.Replace("/Customers/Details/", "");
        }

        // There is no web page for products: the test puts them in the database itself.
        private static string AddProduct(string name, int stock)
        {
            string id = Guid.NewGuid().ToString();
            using (var connection = new MySqlConnection("Server=localhost;Database=lorlavel;User ID=lorlavel;Password=lorlavel"))
            {
                connection.Open();
                // The price is fixed at 9.99, and the shipping test expects that price on the
                // order page.
                var command = new MySqlCommand("INSERT INTO Products (Id, Name, Price, Stock) VALUES (@Id, @Name, 9.99, @Stock)", connection);
                command.Parameters.AddWithValue("@Id", id);
                command.Parameters.AddWithValue("@Name", name);
                command.Parameters.AddWithValue("@Stock", stock);
                command.ExecuteNonQuery();
            }
            return id;
        }

        // Places an order for a new customer and returns its id, read from the order page's Process link.
        private static string PlaceOrder(params string[] productIds)
        {
            // The fields go out as Customers=<new customer id>, then one Products=<id> pair per
            // argument. Passing the same product twice orders it twice.
            var fields = new List<string> { "Customers", AddCustomer("Order Customer") };
            foreach (string productId in productIds) { fields.Add("Products"); fields.Add(productId); }
            string page = Post("/Orders/Add", fields.ToArray()).Content.ReadAsStringAsync().Result;
            return Regex.Match(page, "/Orders/Process/([0-9a-f-]+)").Groups[1].Value;
        }

        [Test]
        public void Home_Page_Shows_The_Title_And_Message()
        {
            string page = Get("/");
            StringAssert.Contains("<title>Order Management System</title>", page);
            StringAssert.Contains("Using NHibernate with ASP.net MVC framework", page);
        }

        [Test]
        public void Customer_List_Links_Each_Customer_To_Its_Details()
        {
            string id = AddCustomer("Listed Customer");
            // The list is fetched after the add, so it must already hold a link to the new
            // customer's details.
            StringAssert.Contains("<a href=\"/Customers/Details/" + id + "\">Listed Customer</a>", Get("/Customers"));
        }

        [Test]
        public void An_Added_Customer_Is_Shown_In_Its_Details()
        {
            string page = Get("/Customers/Details/" + AddCustomer("Added Customer"));
            StringAssert.Contains("<h1>Added Customer</h1>", page);
            StringAssert.Contains("1 Web Street, Hull, East Riding, HU1 1AA", page);
        }

        [Test]
        public void Adding_A_Customer_With_Broken_Rules_Shows_The_Form_With_Them()
        {
            // An empty name keeps the request on the add form, so the body is the form again with
            // the rule message instead of a redirect.
            string noName = PostCustomer("/Customers/Add", "", "1 Web Street").Content.ReadAsStringAsync().Result;
            StringAssert.Contains("Name is a required value", noName);
            StringAssert.Contains("<form method=\"post\">", noName);

            // An empty street makes the address fail instead, and the page must name the missing
            // street.
            string badAddress = PostCustomer("/Customers/Add", "Bad Address", "").Content.ReadAsStringAsync().Result;
            StringAssert.Contains("Street is a required value", badAddress);
        }

        [Test]
        public void An_Edited_Customer_Is_Saved()
        {
            string id = AddCustomer("Before Edit");
            // The edit post must also redirect. Afterwards the edit form and the details page must
            // both show the new values.
            Assert.AreEqual(HttpStatusCode.Found, PostCustomer("/Customers/Edit/" + id, "After Edit", "2 New Street").StatusCode);
            StringAssert.Contains("value=\"After Edit\"", Get("/Customers/Edit/" + id));
            StringAssert.Contains("2 New Street", Get("/Customers/Details/" + id));
        }

        [Test]
        public void Orders_Are_Listed_By_Status()
        {
            string id = PlaceOrder(AddProduct("Listed Product", 1));
            StringAssert.Contains(id, Get("/Orders"));
            Get("/Orders/Cancel/" + id);
            // Once cancelled, the order drops out of the default list. It shows up again when the
            // list is posted with OrderStatus set to cancelled.
            Assert.IsFalse(Get("/Orders").Contains(id));
            StringAssert.Contains(id, Post("/Orders", "OrderStatus", "cancelled").Content.ReadAsStringAsync().Result);
        }

        [Test]
        public void A_Placed_Order_Shows_Its_Customer_Items_And_Status()
        {
            string page = Get("/Orders/Details/" + PlaceOrder(AddProduct("Detailed Product", 1)));
            StringAssert.Contains("Customer: Order Customer", page);
            StringAssert.Contains("<td>Detailed Product</td><td>1</td>", page);
            StringAssert.Contains("Status: placed", page);
        }

        [Test]
        public void An_Order_Without_Products_Shows_The_Form_With_The_Rule()
        {
            string page = Post("/Orders/Add", "Customers", AddCustomer("No Products")).Content.ReadAsStringAsync().Result;
            StringAssert.Contains("An order must have at least one order item", page);
            StringAssert.Contains("<select id=\"Products\" multiple=\"multiple\"", page);
        }

        [Test]
        public void Shipping_An_Order_Takes_Its_Items_Off_The_Stock_Only_When_All_Are_In_Stock()
        {
            string product = AddProduct("Shipped Product", 3);
            // With stock at 3, an order for two ships. The row shows quantity 2, price 9.99 and 1
            // left in stock.
            string shipped = Get("/Orders/Process/" + PlaceOrder(product, product));
            StringAssert.Contains("<td>Shipped Product</td><td>2</td><td>9.99</td><td>1</td>", shipped);
            StringAssert.Contains("Status: shipped", shipped);

            // A second order for two finds only one left, so it stays placed and the stock stays
            // at 1.
            string leftPlaced = Get("/Orders/Process/" + PlaceOrder(product, product));
            StringAssert.Contains("<td>Shipped Product</td><td>2</td><td>9.99</td><td>1</td>", leftPlaced);
            StringAssert.Contains("Status: placed", leftPlaced);
        }

        [Test]
        public void A_Placed_Order_Is_Cancelled()
        {
            string id = PlaceOrder(AddProduct("Cancelled Product", 1));
            // Cancel is a GET that returns the order page. Details then confirms the cancelled
            // status was stored.
            StringAssert.Contains("Status: cancelled", Get("/Orders/Cancel/" + id));
            StringAssert.Contains("Status: cancelled", Get("/Orders/Details/" + id));
        }
    }
}
