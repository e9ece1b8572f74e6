/*
 * Holds a subset of IProduct's identity fields but with setters, and without licenses, antenna,
 * capacity or product type.
 */
using WmuxCommonCS;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IProductData : IModel, INotifyPropertyChanged, IHaveId<int>
    {
        int MajorVersion{get;set;}
        int MinorVersion{get;set;}
        string ProductId{get;set;}
        string MacAddress { get; set; }
        string HwVersion{get;set;}
        string SwVersion{get;set;}
        string SerialNumber{get;set;}
        string ProductName{get;set;}
        bool IsHighResolution{get;set;}
    }
}
