/*
 * One channel as an observable, cloneable model: its value, index, and default, admin-enabled and
 * allowable flags.
 */
using System;

namespace WmuxDALIntefaces
{
    public interface IChannel : LogoFX.Data.IModel, IClonable<IChannel>
    {
        #region Properties
                
        bool IsDefault { get; }

        double Value { get; set; }

        bool IsAdminEnabled { get; }

        bool IsAllowable { get; set; }

        int Index { get; set; }
        
        #endregion Properties
    }
}
