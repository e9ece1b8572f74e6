/*
 * Raises ProgressValueChanged with a double progress value.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface IProgressReporter
    {
        event Action<double> ProgressValueChanged;
    }
}
