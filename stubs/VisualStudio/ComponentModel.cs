// Stand-in for Visual Studio: the component model (MEF host) that hands out the workspace and editor services.
using System;
using System.Collections.Generic;

namespace Microsoft.VisualStudio.ComponentModelHost
{
    public interface SComponentModel
    {
    }

    public interface IComponentModel
    {
        T GetService<T>() where T : class;
    }

    /// <summary>The host's component model: a set of exported objects looked up by type.</summary>
    public sealed class ComponentModel : IComponentModel
    {
        private readonly List<object> _exports = new List<object>();

        public void Add(object export) => _exports.Add(export);

        public T GetService<T>() where T : class
        {
            foreach (var e in _exports)
                if (e is T t)
                    return t;
            return null;
        }
    }
}
