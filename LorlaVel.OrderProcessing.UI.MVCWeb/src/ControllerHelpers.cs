/*
 * Static helpers for controllers: one copies a model's broken rules into MVC model state, and the
 * other turns form text into a double.
 */
using System.Collections.Generic;
using LorlaVel.OrderProcessing.Infrastructure;
using System.Web.Mvc;
using LorlaVel.OrderProcessing.Model;

namespace LorlaVel.OrderProcessing.UI.MVCWeb
{
    public static class ControllerHelpers
    {

        public static void AddRuleViolations(ModelStateDictionary modelState, IEnumerable<BrokenRule> errors)
        {
            foreach (BrokenRule e in errors)
            {
                // Each rule becomes an error keyed by the property it concerns, so the view can
                // show it beside that field.
                modelState.AddModelError(e.RelatesToProperty, e.Rule);
            }
        }

        public static double ConvertStringToDouble(string stringToCheck)
        {

            // Text that IsNumeric rejects yields 0d rather than throwing, so "abc" and "0" give
            // the same result.
            if (Microsoft.VisualBasic.Information.IsNumeric(stringToCheck))
            {
                return Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(stringToCheck);
            }
            else
            {
                return 0d;
            }

        }

    }
}
