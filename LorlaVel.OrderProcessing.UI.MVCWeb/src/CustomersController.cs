/*
 * Serves the customer pages: it lists, shows, edits and adds customers, and every read and save
 * goes through the injected ICustomerService. The GET actions look a customer up by the GUID in
 * the route and pass it to a named view. The POST actions copy the posted fields onto a customer
 * through Update and collect broken rules from an address failure and from the customer. With no
 * rules they save and redirect to Details; otherwise they show the form again with the rules in
 * ModelState.
 */
using System;
using System.Collections.Generic;
using LorlaVel.OrderProcessing.Model;
using LorlaVel.OrderProcessing.Infrastructure;
using System.Web.Mvc;

namespace LorlaVel.OrderProcessing.UI.MVCWeb
{
    public class CustomersController : Controller
    {

        private ICustomerService CustomerService;

        public CustomersController()
        {
        }

        public CustomersController(ICustomerService CustomerService)
        {
            this.CustomerService = CustomerService;
        }

        public object Index()
        {
            IList<Customer> customers = CustomerService.FindAll();
            return View("CustomerList", customers);
        }

        public object Details(string Id)
        {
            Customer customer;
            // new Guid throws FormatException when Id is not a GUID string, before the service is
            // asked.
            Guid key = new Guid(Id);

            customer = CustomerService.FindBy(key);

            return View("CustomerDetail", customer);
        }

        public object Edit(string Id)
        {
            Customer customer;
            Guid key = new Guid(Id);

            customer = CustomerService.FindBy(key);

            return View("CustomerDetailEdit", customer);
        }

        [AcceptVerbs(HttpVerbs.Post)]
        public object Edit(string Id, FormCollection formValues)
        {

            List<BrokenRule> errors = new List<BrokenRule>();
            Customer customer;
            Guid key = new Guid(Id);
            customer = CustomerService.FindBy(key);

            try
            {
                // Update sets Name and Email before it builds the Address. If the address throws,
                // those two are already changed and the customer keeps its previous address.
                Update(customer);
            }
            catch (InvalidAddressException ex)
            {
                errors.Add(new BrokenRule("Address", ex.Message));
            }

            // Saving needs both sources to be empty: the rules the customer reports and the
            // address error caught above.
            if (customer.GetBrokenRules().Count == 0 && errors.Count == 0)
            {
                CustomerService.Save(customer);
                // After a successful save the browser is sent on to Details with the saved
                // customer's Id, instead of getting a page back from the POST.
                return RedirectToAction("Details", new { Id = customer.Id.ToString() });
            }
            else
            {
                foreach (BrokenRule rule in customer.GetBrokenRules())
                {
                    errors.Add(rule);
                }
                // The address error comes first, then the customer's own rules. All of them go
                // into ModelState for the form to show.
                ControllerHelpers.AddRuleViolations(ModelState, errors);
                return View("CustomerDetailEdit", customer);
            }

        }

        public object Add()
        {
            Customer cust = new Customer();
            // A new customer is given a NullAddress, so the view always gets an address object.
            cust.Address = new NullAddress();
            return View("CustomerAdd", cust);
        }

        [AcceptVerbs(HttpVerbs.Post)]
        public object Add(FormCollection formValues)
        {

            Customer customer = new Customer();
            List<BrokenRule> errors = new List<BrokenRule>();
            bool badAddress = false;

            try
            {
                Update(customer);
            }
            catch (InvalidAddressException ex)
            {
                errors.Add(new BrokenRule("Address", ex.Message));
                badAddress = true;
            }

            if (customer.GetBrokenRules().Count == 0 && errors.Count == 0)
            {
                CustomerService.Save(customer);
                return RedirectToAction("Details", new { Id = customer.Id.ToString() });
            }
            else
            {
                foreach (BrokenRule rule in customer.GetBrokenRules())
                {
                    errors.Add(rule);
                }
                ControllerHelpers.AddRuleViolations(ModelState, errors);
                // When the address failed, the new customer's Address was never set, so it gets a
                // NullAddress, the same as the empty add form.
                if (badAddress == true) customer.Address = new NullAddress();
                return View("CustomerAdd", customer);
            }

        }

        private void Update(Customer Customer)
        {
            // Fields are read by name from Request.Form. The Address takes four of them, in the
            // order street, city, county, postcode.
            Customer.Name = Request.Form["Name"];
            Customer.Email = Request.Form["Email"];
            Customer.Address = new Address(Request.Form["Street"], Request.Form["City"], Request.Form["County"], Request.Form["PostCode"]);

        }

    }
}
