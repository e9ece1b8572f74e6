/*
 * Presents diagnostic items as a multi-select list, each wrapped in its own DiagnosticViewModel.
 */
using System.Collections;
using System.Collections.Generic;
using LogoFX.ViewModels;
using LogoFX.Infra;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using Caliburn.Micro;

namespace PelveTro.Dialogs.ViewModels
{
    public class DiagnosticMonitorDataViewModel : SelectorViewModel<object, IDiagnosticItem>
    {
        /// <summary>
        /// Passes null as the first base argument, plus a factory that wraps every IDiagnosticItem.
        /// </summary>
        public DiagnosticMonitorDataViewModel(IEnumerable models)
            : base(null, 
                    models, 
                    (IDiagnosticItem a) => new DiagnosticViewModel(a),
                    SelectionMode.Multiple)
        {

        }
    }
}
