/*
 * Contract with one method taking the Type of an options page.
 */
using System;

namespace MultiLangServices
{
  public interface IShowOptionPage
  {
    void ShowOptionPage(Type optionsPageType);
  }

} // namespace
