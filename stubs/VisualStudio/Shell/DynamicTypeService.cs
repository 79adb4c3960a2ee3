// Stand-in for Visual Studio: type resolution for a project (types of the loaded and referenced assemblies).
using System;
using System.ComponentModel.Design;
using System.Linq;
using System.Reflection;
using Microsoft.VisualStudio.Shell.Interop;

namespace Microsoft.VisualStudio.Shell.Design
{
    public class DynamicTypeService
    {
        /// <summary>
        /// The hierarchy is ignored, and each call gets a new resolver over the assemblies loaded
        /// in this process. Visual Studio resolves against the given project's references.
        /// </summary>
        public ITypeResolutionService GetTypeResolutionService(IVsHierarchy hierarchy) => new TypeResolutionService();

        private sealed class TypeResolutionService : ITypeResolutionService
        {
            public Assembly GetAssembly(AssemblyName name) => GetAssembly(name, false);

            public Assembly GetAssembly(AssemblyName name, bool throwOnError)
            {
                try
                {
                    return AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => AssemblyName.ReferenceMatchesDefinition(name, a.GetName()))
                        ?? Assembly.Load(name);
                }
                catch when (!throwOnError)
                {
                    return null;
                }
            }

            public string GetPathOfAssembly(AssemblyName name) => GetAssembly(name)?.Location;

            public Type GetType(string name) => GetType(name, false, false);

            public Type GetType(string name, bool throwOnError) => GetType(name, throwOnError, false);

            public Type GetType(string name, bool throwOnError, bool ignoreCase)
            {
                var t = Type.GetType(name, false, ignoreCase);
                if (t != null)
                    return t;
                var shortName = name.Split(',')[0].Trim();
                foreach (var a in AppDomain.CurrentDomain.GetAssemblies())
                {
                    t = a.GetType(shortName, false, ignoreCase);
                    if (t != null)
                        return t;
                }
                if (throwOnError)
                    throw new TypeLoadException(name);
                return null;
            }

            public void ReferenceAssembly(AssemblyName name) => GetAssembly(name);
        }
    }
}
