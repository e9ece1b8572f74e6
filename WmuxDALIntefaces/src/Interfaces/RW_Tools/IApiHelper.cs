/*
 * Singleton, disposable helper that loads ApiParams from a named JSON file.
 */
using System;
using WmuxDALIntefaces.Interfaces.BraneRex;

namespace WmuxDALIntefaces.Interfaces.RW_Tools
{
  public interface IApiHelper: ISingletoneService, IDisposable
  {
    ApiParams LoadJson(string fileName);
  }
}
