/*
 * Lists, shows, adds, processes and cancels orders, reading and writing through the injected
 * order, customer and product services. Ids arrive as strings and are parsed into Guids, so
 * malformed text throws before any service call. FindOrderStatusFrom maps status text to an
 * OrderStatus. Adding an order checks its broken rules and, if any exist, refills the dropdowns
 * and returns the form with the errors.
 */
using System;
using System.Collections.Generic;
using LorlaVel.OrderProcessing.Model;
using LorlaVel.OrderProcessing.Infrastructure;
using System.Web.Mvc;

namespace LorlaVel.OrderProcessing.UI.MVCWeb
{
    public class OrdersController : Controller
    {

        private IOrderService OrderService;
        private ICustomerService CustomerService;
        private IProductService ProductService;

        /// <summary>
        /// This constructor leaves all three services null. StructureMap picks the constructor with
        /// the most parameters, so the container uses the one below.
        /// </summary>
        public OrdersController()
        {
        }

        public OrdersController(IOrderService OrderService, ICustomerService CustomerService, IProductService ProductService)
        {
            this.OrderService = OrderService;
            this.CustomerService = CustomerService;
            this.ProductService = ProductService;
        }

        public object Index()
        {
            return ViewAllOrdersBy("placed");
        }

        [AcceptVerbs(HttpVerbs.Post)]
        public object Index(FormCollection formValues)
        {
            // Reads the dropdown value directly from Request.Form, so a missing or unknown value
            // still lists placed orders.
            return ViewAllOrdersBy(Request.Form["OrderStatus"]);
        }

        public object ViewAllOrdersBy(string OrderStatus)
        {
            IList<Order> orders;

            orders = OrderService.GetAllOrdersBy(FindOrderStatusFrom(OrderStatus));
            // Offers every OrderStatus name and preselects the requested text, so text that
            // matches no name leaves nothing preselected.
            ViewData["OrderStatus"] = new SelectList(Enum.GetNames(typeof(LorlaVel.OrderProcessing.Model.OrderStatus)), OrderStatus);

            return View("OrderList", orders);
        }

        public object Details(string Id)
        {
            Order order;
            Guid key = new Guid(Id);

            order = OrderService.FindBy(key);

            return View("OrderDetail", order);
        }

        public object Add()
        {
            List<Customer> customerList = CustomerService.FindAll();
            List<Product> productList = ProductService.FindAll();

            ViewData["Customers"] = new SelectList(customerList, "Id", "Name");
            ViewData["Products"] = new SelectList(productList, "Id", "Name");

            return View("OrderAdd");
        }

        public object Process(string Id)
        {
            Order order = OrderService.FindBy(new Guid(Id));

            // Only an order whose CanProcess returns true reaches the service; otherwise the
            // detail view shows the order unchanged.
            if (order.CanProcess()) OrderService.Process(order);
            return View("OrderDetail", order);
        }

        public object Cancel(string Id)
        {
            Order order = OrderService.FindBy(new Guid(Id));

            if (order.CanCancel() == true)
            {
                // The cancel is made on the loaded order, and Save hands that changed order back
                // to the service.
                order.Cancel();
                OrderService.Save(order);
            }

            return View("OrderDetail", order);
        }

        [AcceptVerbs(HttpVerbs.Post)]
        public object Add(FormCollection formValues)
        {
            string products = Request.Form["Products"];
            string customer = Request.Form["Customers"];
            Order order = new Order();

            if (!string.IsNullOrEmpty(products))
            {
                // Several selected products arrive as one comma-joined value, for example
                // "id1,id2" for two items. Each id is looked up and added, so one bad id throws.
                string[] productList = products.Split(',');

                foreach (string item in productList)
                {
                    order.Add(ProductService.FindBy(new Guid(item)));
                }
            }

            if (!string.IsNullOrEmpty(customer))
            {
                Customer theCustomer = CustomerService.FindBy(new Guid(customer));
                order.Customer = theCustomer;
                // The despatch address is taken from the customer's stored address.
                order.DespatchAddress = theCustomer.Address;
            }

            // Validation runs only after both fields are applied, so a missing product or customer
            // is left for GetBrokenRules to judge.
            if (order.GetBrokenRules().Count == 0)
            {
                OrderService.Place(order);
                return View("OrderDetail", order);
            }
            else
            {
                ControllerHelpers.AddRuleViolations(ModelState, order.GetBrokenRules());
                // ViewData lasts for only one request, so the dropdowns are rebuilt. The order is
                // passed back so the form can show what was entered.
                List<Customer> customerList = CustomerService.FindAll();
                List<Product> productList = ProductService.FindAll();

                ViewData["Customers"] = new SelectList(customerList, "Id", "Name");
                ViewData["Products"] = new SelectList(productList, "Id", "Name");
                return View("OrderAdd", order);
            }
        }

        public OrderStatus FindOrderStatusFrom(string Status)
        {

            if (Status == OrderStatus.placed.ToString())
            {
                return OrderStatus.placed;
            }
            else if (Status == OrderStatus.shipped.ToString())
            {
                return OrderStatus.shipped;
            }
            else if (Status == OrderStatus.cancelled.ToString())
            {
                return OrderStatus.cancelled;
            }
            else
            {
                // Any other text, including null, falls back to placed, the same status the plain
                // Index lists.
                return OrderStatus.placed;
            }

        }
    }
}
