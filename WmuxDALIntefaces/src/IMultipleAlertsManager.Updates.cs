/*
 * Partial alerts-manager part: an alert-updated event and a request for all MIB data.
 */
using System;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public partial interface IMultipleAlertsManager : IModel
    {
        event Action OnAlertUpdated;        
        void RequestAllMibsData();
    }
}
