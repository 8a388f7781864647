/*
 * Sets up the StructureMap container by running ConfigStructureMap through
 * ObjectFactory.Initialize, which adds a single ServiceRegistry. That registry maps each
 * repository interface, each service interface and the unit-of-work interface to a concrete class.
 * ConfigureStructureMap must run before ObjectFactory is asked for a controller, because
 * controllers get their dependencies from these mappings.
 */
using StructureMap;
using StructureMap.Configuration.DSL;
using LorlaVel.OrderProcessing.Model;
using LorlaVel.OrderProcessing.NhibernateRepository;
using LorlaVel.OrderProcessing.Services;
using LorlaVel.OrderProcessing.Infrastructure;

namespace LorlaVel.OrderProcessing.UI.MVCWeb
{
    public class BootStrapper
    {

        public static void ConfigureStructureMap()
        {
            ObjectFactory.Initialize(ConfigStructureMap);
        }

        private static void ConfigStructureMap(IInitializationExpression x)
        {
            x.AddRegistry(new ServiceRegistry());
        }

        public class ServiceRegistry : Registry
        {

            public ServiceRegistry()
            {

                // TheDefaultIsConcreteType sets the class that is built when the interface is
                // requested, and the container fills that class's constructor arguments from these
                // same mappings.
                ForRequestedType<IProductRepository>()
                    .TheDefaultIsConcreteType<ProductRepository>();

                ForRequestedType<IOrderRepository>()
                    .TheDefaultIsConcreteType<OrderRepository>();

                ForRequestedType<ICustomerRepository>()
                    .TheDefaultIsConcreteType<CustomerRepository>();

                ForRequestedType<ICustomerService>()
                    .TheDefaultIsConcreteType<CustomerService>();

                ForRequestedType<IProductService>()
                    .TheDefaultIsConcreteType<ProductService>();

                ForRequestedType<IOrderService>()
                    .TheDefaultIsConcreteType<OrderService>();

                ForRequestedType<IUnitOfWork>()
                    .TheDefaultIsConcreteType<NhibernateUnitOfWork>();
            }

        }

    }
}
