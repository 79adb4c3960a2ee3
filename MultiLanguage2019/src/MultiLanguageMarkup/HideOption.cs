/*
 * Three values: node, tree, or none.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;

namespace MultiLanguageMarkup
{
    internal enum HideOption
    {
        node,
        tree, 
        none,
    }
}
