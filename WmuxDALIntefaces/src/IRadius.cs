/*
 * Extends the shared RADIUS base model with authorization, install-confirmation and Hsu
 * accounting-mode switches, plus a read-only feature-availability flag.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IRadius : IRadiusBase, IClonable<IRadius>
    {
        bool AuthorizationEnabled { get; set; }
        bool IsFeatureAllowed { get; }
        bool IsInstallConfirmationRequired { get; set; }
        bool IsRadiusHsuAccountingMode { get; set; } 
    }
}
