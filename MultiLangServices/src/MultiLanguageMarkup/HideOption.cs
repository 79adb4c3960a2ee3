/*
 * Internal three-way option whose members implicitly number 0, 1 and 2.
 */
using System.Collections;												//IComparer, ...
using System.ComponentModel;											//SortDescription
using System.Globalization;                                        //CultureInfo

namespace MultiLanguageMarkup
{
  internal enum HideOption
  {
    node = 0,
    tree,
    none
  }
}
