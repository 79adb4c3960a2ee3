/*
 * Internal enum listing three hide choices: node, tree and none.
 */
using System.Windows;
using System.Windows.Controls;


namespace MultiLanguageMarkup
{
internal enum HideOption
{
  node,
  tree,
  none,
}

}
