/*
 * Carries the result of a band change: warning messages in a list created empty that only this
 * class can replace, and whether a reset is required.
 */
using System.Collections.Generic;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class ChangeBandDataHolder : IChangeBandResponse
    {
        public ChangeBandDataHolder()
        {
            Warnings = new List<string>();
        }

        #region Implementation of IChangeBandResponse

        public List<string> Warnings
        {
            get; private set;
        }

        public bool ResetRequired
        {
            get; set;
        }

        #endregion
    }
}
