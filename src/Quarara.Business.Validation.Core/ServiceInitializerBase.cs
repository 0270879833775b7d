/*
 * Creates the validation service, either from a named type or from a default, using the type's
 * public parameterless constructor.
 */
using System;

namespace Quarara.Business.Validation.Core
{

    public interface IServiceInitializer
    {
        IValidationService GetService(string serviceAssemblyName="");
    }

    public class ServiceInitializerBase : IServiceInitializer
    {
        public ServiceInitializerBase()
        { }
        public virtual IValidationService GetService(string serviceAssemblyName = "")
        {
            Type type = null;
            if (string.IsNullOrEmpty(serviceAssemblyName))
            {
                type = typeof(ValidationServiceBase);
            }
            else
            {
                // Ignores case and throws if the name cannot be resolved. The resolved type must
                // implement IValidationService or the cast fails.
                type = Type.GetType(serviceAssemblyName, true, true);
            }
            return (IValidationService)Activator.CreateInstance(type);
        }
    }
}
