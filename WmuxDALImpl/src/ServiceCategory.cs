/*
 * Models one service category: a fixed id, uplink and downlink resources and MIR, per-direction
 * QoS lists, HSU resource type, delay sensitivity, VoIP and PPPoE/DHCP filtering. Scalar setters
 * raise property-change notifications, but the QoS lists and the filtering properties do not.
 * Clone builds a new category with the same id and deep-copies each QoS entry. Equals compares all
 * fields, including the QoS lists item by item. UpdateData copies every field except the id from
 * another category.
 */
using System;
using WmuxDALIntefaces;
using System.Collections.Generic;
using WmuxCommonCS;
using System.Runtime.Serialization;
using static WmuxCommonCS.BLConsts;

namespace WmuxDALImpl
{
    [DataContract(Name = "ServiceCategory", Namespace = "")]
    [KnownType(typeof(QosMpData))]
    [KnownType(typeof(HsuResourceTypes))]
    [KnownType(typeof(HsuDelaySensitivities))]
    [KnownType(typeof(PpoeFiltering))]
    [KnownType(typeof(DhcpPpoeFiltering))]
    public class ServiceCategory : LogoFX.Data.Model, IServiceCategory
    {
        /// <summary>
        /// Readonly, so the id is fixed at construction. It is marked [DataMember] so data-contract
        /// deserialization, which writes fields directly, can restore it without a setter.
        /// </summary>
        [DataMember] private readonly Int32 _categoryId;
        private String _categoryName;
        private Int32 _categoryUlResources;
        private Int32 _categoryDlResources;
        private Double _categoryUlMir;
        private Double _categoryDlMir;
        private HsuResourceTypes _hsuResourceType;
        private HsuDelaySensitivities _delaySensitivity;
        private Boolean _voIpEnabled;

        public Int32 CategoryId
        {
            get { return _categoryId; }
        }

        [DataMember]
        public String CategoryName
        {
            get { return _categoryName; }
            set
            {
                _categoryName = value;
                NotifyOfPropertyChange(()=> CategoryName);
            }
        }

        [DataMember]
        public Int32 CategoryUlResources
        {
            get { return _categoryUlResources; }
            set
            {
                _categoryUlResources = value;
                NotifyOfPropertyChange(() => CategoryUlResources);
            }
        }

        [DataMember]
        public Int32 CategoryDlResources
        {
            get { return _categoryDlResources; }
            set
            {
                _categoryDlResources = value;
                NotifyOfPropertyChange(() => CategoryDlResources);
            }
        }

        [DataMember]
        public Double CategoryUlMir
        {
            get { return _categoryUlMir; }
            set
            {
                _categoryUlMir = value;
                NotifyOfPropertyChange(() => CategoryUlMir);
            }
        }

        [DataMember]
        public Double CategoryDlMir
        {
            get { return _categoryDlMir; }
            set
            {
                _categoryDlMir = value;
                NotifyOfPropertyChange(() => CategoryDlMir);
            }
        }

        /// <summary>
        /// Setting or replacing a QoS list raises no notification, so listeners see no change event
        /// when a list is swapped.
        /// </summary>
        [DataMember]
        public List<IQosMpData> CategoryQosUl { get; set; }

        [DataMember]
        public List<IQosMpData> CategoryQosDl { get; set; }

        [DataMember]
        public HsuResourceTypes HsuResourceType
        {
            get { return _hsuResourceType; }
            set
            {
                _hsuResourceType = value;
                NotifyOfPropertyChange(() => HsuResourceType);
            }
        }

        [DataMember]
        public HsuDelaySensitivities DelaySensitivity
        {
            get { return _delaySensitivity; }
            set
            {
                _delaySensitivity = value;
                NotifyOfPropertyChange(() => DelaySensitivity);
            }
        }

        [DataMember]
        public PpoeFiltering PppoeFiltering { get; set; }

        [DataMember]
        public DhcpPpoeFiltering DhcpFiltering { get; set; }

        [DataMember]
        public Boolean VoIpEnabled
        {
            get { return _voIpEnabled; }
            set
            {
                _voIpEnabled = value;
                NotifyOfPropertyChange(() => VoIpEnabled);
            }
        }

        /// <summary>
        /// This is the only constructor. Every other field starts at its default, and both QoS
        /// lists start as null until set.
        /// </summary>
        public ServiceCategory(Int32 categoryId)
        {
            _categoryId = categoryId;
        }

        #region ICategory implementation

        /// <summary>
        /// Creates the copy of the object
        /// </summary>
        /// <returns></returns>
        public IServiceCategory Clone()
        {
            // The id goes through the constructor because it has no setter. New empty QoS lists
            // are created here so the source's lists are never shared with the copy.
            var retVal = new ServiceCategory(_categoryId)
                {
                    CategoryName = CategoryName,
                    CategoryUlResources = CategoryUlResources,
                    CategoryDlResources = CategoryDlResources,
                    CategoryUlMir = CategoryUlMir,
                    CategoryDlMir = CategoryDlMir,
                    DelaySensitivity = DelaySensitivity,
                    HsuResourceType = HsuResourceType,
                    CategoryQosUl = new List<IQosMpData>(),
                    CategoryQosDl = new List<IQosMpData>(),
                    VoIpEnabled = VoIpEnabled,
                    PppoeFiltering = PppoeFiltering,
                    DhcpFiltering = DhcpFiltering
                };

            // A null source list leaves the copy with an empty list rather than null, and each
            // entry is copied with its own Clone.
            if(CategoryQosUl != null)
                CategoryQosUl.ForEach(a => retVal.CategoryQosUl.Add(a.Clone()));
            if(CategoryQosDl != null)
                CategoryQosDl.ForEach(a => retVal.CategoryQosDl.Add(a.Clone()));

            return retVal;
        }

        /// <summary>
        /// Checks whether another ICategory object contains identical data
        /// </summary>
        /// <param name="other">ICategory object for compare</param>
        /// <returns>True if the objects are identical</returns>
        public bool Equals(IServiceCategory other)
        {
            // The QoS lists are compared item by item, in order.
            return String.Equals(CategoryName, other.CategoryName)
                   && CategoryId == other.CategoryId
                   && CategoryUlResources == other.CategoryUlResources
                   && CategoryDlResources == other.CategoryDlResources
                   && CategoryUlMir == other.CategoryUlMir
                   && CategoryDlMir == other.CategoryDlMir
                   && DelaySensitivity == other.DelaySensitivity
                   && HsuResourceType == other.HsuResourceType
                   && QosListsEqual(CategoryQosUl, other.CategoryQosUl)
                   && VoIpEnabled == other.VoIpEnabled
                   && QosListsEqual(CategoryQosDl, other.CategoryQosDl)
                   && PppoeFiltering == other.PppoeFiltering
                   && DhcpFiltering == other.DhcpFiltering;
        }

        /// <summary>
        /// Both null or the same instance counts as equal. One null and one not, or different
        /// counts, is unequal. Otherwise entries are compared by position with their own Equals, so
        /// {A,B} and {B,A} differ.
        /// </summary>
        private static bool QosListsEqual(List<IQosMpData> a, List<IQosMpData> b)
        {
            if (ReferenceEquals(a, b)) return true;
            if (a == null || b == null || a.Count != b.Count) return false;
            for (int i = 0; i < a.Count; i++)
            {
                // For a null a[i] the entry matches only a null b[i]; otherwise b[i] is passed to
                // a[i].Equals, which decides how a null b[i] compares.
                if (a[i] == null ? b[i] != null : !a[i].Equals(b[i])) return false;
            }
            return true;
        }

        /// <summary>
        /// Updates all members by given object
        /// </summary>
        /// <param name="data">Class that implements ICategory</param>
        public void UpdateData(IServiceCategory data)
        {
            // The id is not copied: the category keeps its own id and takes every other field from
            // data, which must not be null.
            CategoryName = data.CategoryName;
            CategoryUlResources = data.CategoryUlResources;
            CategoryDlResources = data.CategoryDlResources;
            CategoryUlMir = data.CategoryUlMir;
            CategoryDlMir = data.CategoryDlMir;
            DelaySensitivity = data.DelaySensitivity;
            HsuResourceType = data.HsuResourceType;
            // The lists are assigned by reference, unlike Clone. After this call both categories
            // share the same list instances, so adding or removing entries through one shows in
            // the other.
            CategoryQosUl = data.CategoryQosUl;
            CategoryQosDl = data.CategoryQosDl;
            VoIpEnabled = data.VoIpEnabled;
            PppoeFiltering = data.PppoeFiltering;
            DhcpFiltering = data.DhcpFiltering;
        }

        #endregion
    }
}
