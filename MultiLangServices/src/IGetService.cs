using System;

namespace MultiLangServices
{
  /// <summary>
  /// Lets callers ask the package for a service by its type.
  /// </summary>
  public interface IGetService
  {
    object GetService(Type serviceType);
  }

} // namespace
