/*
 * Wraps a feature list in a multi-select selector whose items each wrap one IFeature, so the
 * restore dialog can show and pick features.
 */
using System.Collections;
using System.Collections.Generic;
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace BraveRo.Dialogs.ViewModels.ConfigurationRestore
{
    public class FeatureDataViewModel : SelectorViewModel<object, IFeature>
    {
        public FeatureDataViewModel(IEnumerable models)
            : base(null, models, feature => new FeatureItemViewModel(feature), SelectionMode.Multiple)
        {
            
        }
    }

    class FeatureItemViewModel : ObjectViewModel<IFeature>
    {
        public FeatureItemViewModel(IFeature feature) : base(feature)
        {
            
        }
    }
}
