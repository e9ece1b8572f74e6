/*
 * Describes a product's identity with read-only fields: id, name, hardware and software versions,
 * serial number, aggregate capacity, MAC, antenna description, major and minor version numbers, a
 * high resolution flag and product type. The license list is the only settable member.
 */
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS;
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IProduct : IModel,INotifyPropertyChanged, IHaveId<int>
    {
        string ProductId { get; }
        string ProductName { get; }
        string HwVersion { get; }
        string SwVersion { get; }
        string SerialNumber { get; }
        string AggregateCapacity { get; }
        string MacAddress { get; }
        string AntennaDescription { get; }
        int MajorVersion { get; }
        int MinorVersion { get; }
        bool IsHighResolution { get; }

        List<LicenseKeyRow> Licenses { get; set; }
        string ProductType { get; }
    }
}
