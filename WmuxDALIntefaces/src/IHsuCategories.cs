/*
 * Wraps a read-only list of service categories in a bindable, cloneable model keyed by an int Id.
 */
using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IHsuCategories : IModel, INotifyPropertyChanged, IHaveId<int>, IClonable<IHsuCategories>
    {
        List<IServiceCategory> ServiceCategories { get;  }
    }

}
