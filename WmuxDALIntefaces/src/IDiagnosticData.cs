/*
 * Diagnostic model that pairs the list of diagnostic items with the list of diagnostic CPEs.
 */
using System.Collections.Generic;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IDiagnosticData: IModel
    {
        IList<IDiagnosticItem> DiagnosticItems { get; }
        IList<IDiagnosticDevice> DiagnosticCpes { get; }

    }
}
