/*
 * Wraps one IDiagnosticItem in the LogoFX ObjectViewModel base so a view can bind to it; it adds
 * nothing else.
 */
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class DiagnosticViewModel : ObjectViewModel<IDiagnosticItem>
    {
        public DiagnosticViewModel(IDiagnosticItem diagnosticItem) : base(diagnosticItem)
        {
        }
    }
}
