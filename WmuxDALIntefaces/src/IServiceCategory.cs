/*
 * Describes a service category: a read-only ID, name, VoIP flag, Ul and Dl resources, MIR values
 * and QoS queue lists, plus Hsu resource type, delay sensitivity and filtering options. Equality
 * is defined against other categories, and UpdateData takes another category as its source.
 */
using LogoFX.Data;
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IServiceCategory : IModel, IClonable<IServiceCategory>, IEquatable<IServiceCategory>
    {
        int CategoryId { get; }
        string CategoryName { get; set; }
        bool VoIpEnabled { get; set; }
        int CategoryUlResources { get; set; }
        int CategoryDlResources { get; set; }
        double CategoryUlMir { get; set; }
        double CategoryDlMir { get; set; }
        List<IQosMpData> CategoryQosUl { get; set; }
        List<IQosMpData> CategoryQosDl { get; set; }
        BLConsts.HsuResourceTypes HsuResourceType { get; set; }
        BLConsts.HsuDelaySensitivities DelaySensitivity { get; set; }
        BLConsts.PpoeFiltering PppoeFiltering { get; set; }
        BLConsts.DhcpPpoeFiltering DhcpFiltering { get; set; }
        void UpdateData(IServiceCategory serviceCategory);
    }
}
