/*
 * A disposable device view for uploading mobility settings: it holds a validity flag, an upload
 * status, a community string and available downlink and uplink resources. Its SetLevelData reports
 * completion through an Action<bool>.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALIntefaces
{
    public interface IBtsUploadConfiguration : IDevice, IDisposable
    {
        bool IsValid { get; set; }

        BLConsts.UploadMobilitySettingsStatus Status { get; set; }

        string CommunityString { get; set; }

        int AvailableResourcesDl { get; set; }

        int AvailableResourcesUl { get; set; }

        int MaxNumOfLinks { get; }

        int NumOfFixedRegistered { get; }

        void SetLevelData(ILevelSettings levelSettings, List<int> newCpes, System.Action<bool> callback);
    }
}
