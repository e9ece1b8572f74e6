/*
 * Reports the ATPC mode and rate, sets both together through UpdateValues, and lists rates with
 * RSS display text for a channel bandwidth.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IAtpc : LogoFX.Data.IModel, IClonable<IAtpc>
    {
        #region Properties

        AtpcModes Mode { get; }

        int Rate { get; }

        #endregion Properties

        #region Public methods

        void UpdateValues(AtpcModes mode, int rate);

        #endregion Public methods

        List<IAtpcRate> GetRatesRssList(int channelBw);
    }
}
