/*
 * Lets MVC build controllers through StructureMap, so their constructor dependencies come from the
 * container's registrations. If that fails, the container's configuration is written to debug
 * output.
 */
using System;
using System.Web.Mvc;
using StructureMap;

namespace LorlaVel.OrderProcessing.UI.MVCWeb
{
    public class IoCControllerFactory : DefaultControllerFactory
    {

        protected override IController GetControllerInstance(System.Web.Routing.RequestContext requestContext, System.Type controllerType)
        {
            try
            {
                return (IController)ObjectFactory.GetInstance(controllerType);
            }
            catch (Exception)
            {
                System.Diagnostics.Debug.WriteLine(ObjectFactory.WhatDoIHave());
                // The bare throw rethrows the original exception with its stack trace intact.
                throw;
            }
        }

    }
}
