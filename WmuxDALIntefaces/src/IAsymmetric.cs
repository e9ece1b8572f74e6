/*
 * Holds the current and desired transmit ratio with read-only limits, and returns bounds plus a
 * warning or alert text for a given value.
 */
namespace WmuxDALIntefaces
{
    public interface IAsymmetric: LogoFX.Data.IModel, IClonable<IAsymmetric>
    {
        int CurrentRatio { get; set; }

        int DesiredRatio { get; set; }

        int MaxTxRatio { get; }

        int MinTxRatio { get; }

        int GetMinBound();
        
        int GetMaxBound();
        
        string GetWarningMessage(int val);
        
        string GetAlert(int val);        
    }
}
