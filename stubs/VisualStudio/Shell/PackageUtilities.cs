// Stand-in for Visual Studio: project capability checks.
using System.Linq;
using Microsoft.VisualStudio.Shell.Interop;

namespace Microsoft.VisualStudio.Shell
{
    /// <summary>A hierarchy of the stand-in that knows its project's capabilities.</summary>
    internal interface IProjectCapabilities
    {
        string[] Capabilities { get; }
    }

    public static class PackageUtilities
    {
        /// <summary>True when the project has every capability named in the expression (names joined by '&amp;').</summary>
        public static bool IsCapabilityMatch(IVsHierarchy hierarchy, string capabilityExpression)
        {
            var caps = (hierarchy as IProjectCapabilities)?.Capabilities;
            return caps != null && capabilityExpression.Split('&').Select(c => c.Trim())
                .All(c => caps.Contains(c, System.StringComparer.OrdinalIgnoreCase));
        }
    }
}
