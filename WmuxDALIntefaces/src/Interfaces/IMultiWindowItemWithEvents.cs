/*
 * Multi-window item that also exposes a parameterless OnClose event.
 */
using System;

namespace WmuxDALIntefaces.Interfaces
{
  public interface IMultiWindowItemWithEvents : IMultiWindowItem
  {
    event Action OnClose;
  }
}
