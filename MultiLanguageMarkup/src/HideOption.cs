/*
 * Defines three hide choices as an enum: node, tree or none.
 */
using MultiLanguageMarkup;

namespace MultiLanguageMarkup
{
    enum HideOption
    {
        /// <summary>
        /// Value zero, so an unset HideOption defaults to node.
        /// </summary>
        node,
        tree,
        none
    }
}
