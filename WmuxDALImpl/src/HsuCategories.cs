/*
 * Holds a list of service categories, serialized under the contract name HsuCategories with an
 * empty namespace.
 */
using System.Runtime.Serialization;
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    [DataContract(Name = "HsuCategories", Namespace = "")]
    public class HsuCategories : Model, IHsuCategories
    {
        [DataMember]
        public System.Collections.Generic.List<IServiceCategory> ServiceCategories { get; private set; }

        public HsuCategories()
        {
            ServiceCategories = new System.Collections.Generic.List<IServiceCategory>();
        }

        /// <summary>
        /// Makes a deep copy: each category is duplicated through its own Clone, so edits to the
        /// copy's entries leave the original untouched. An empty source gives an empty list.
        /// </summary>
        public IHsuCategories Clone()
        {
            var retVal = new HsuCategories {ServiceCategories = new System.Collections.Generic.List<IServiceCategory>()};
            ServiceCategories.ForEach(a => retVal.ServiceCategories.Add(a.Clone()));
            return retVal;
        }
    }
}
