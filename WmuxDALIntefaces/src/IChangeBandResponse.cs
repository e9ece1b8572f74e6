/*
 * Result of a band change: warning texts and whether a reset is required.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IChangeBandResponse
    {
        List<string> Warnings { get; }

        bool ResetRequired { get; set; }
    }
}
