// Stands in for Caliburn.Micro.UseViewAttribute, a LogoFX extension of Caliburn.Micro (its users import
// only Caliburn.Micro; Caliburn.Micro.Core 5.0.258 has no such attribute). WindowManager.LocateView reads it.
using System;

namespace Caliburn.Micro
{
    /// <summary>Names the view that shows this view model, where the name differs from the view model's.</summary>
    [AttributeUsage(AttributeTargets.Class, AllowMultiple = false, Inherited = true)]
    public class UseViewAttribute : Attribute
    {
        public UseViewAttribute(string viewName)
        {
            ViewName = viewName;
        }

        public string ViewName { get; private set; }
    }
}
