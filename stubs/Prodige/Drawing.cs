// Stand-in for Prodige.Drawing Element and Picture (only what the callers use).
using System.ComponentModel;

namespace Prodige.Drawing
{
    /// <summary>A drawing element; sited in a designer, its site names it.</summary>
    public class Element
    {
        public ISite Site { get; set; }
    }

    /// <summary>A picture: a component a designer can have as its root.</summary>
    public class Picture : Component
    {
    }
}
