/*
 * Serves the landing page, passing a title and a message to the default Index view through
 * ViewData.
 */
using System.Web.Mvc;

namespace LorlaVel.OrderProcessing.UI.MVCWeb
{
    public class HomeController : Controller
    {

        public object Index()
        {
            ViewData["Title"] = "Order Management System";
            ViewData["Message"] = "Using NHibernate with ASP.net MVC framework";
            return View();
        }

    }
}
