/*
 * Holds the diagnostic items and device entries that a manager builds; both lists can be set only
 * inside this assembly.
 */
namespace WmuxDALImpl
{
    using System.Collections.Generic;
    using LogoFX.Data;
    using WmuxDALIntefaces;

    internal class DiagnosticData : Model, IDiagnosticData
    {
        public IList<IDiagnosticItem> DiagnosticItems { get; internal set; }
        public IList<IDiagnosticDevice> DiagnosticCpes { get; internal set; }
    }
}
