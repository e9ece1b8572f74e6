/*
 * Holds revision, major and minor agent versions, a target release, and a dictionary that maps
 * each mobility type to its list of level settings. WriteToEncryptedFile saves the settings under
 * a file name.
 */
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IMobilitySettings
    {
        int Revision { get; set; }
        int MajorAgentVersion { get; set; }
        int MinorAgentVersion { get; set; }
        string TargetRelease { get; set; }
               

        Dictionary<BLConsts.MobilityTypes, List<ILevelSettings>> MobilityTypeSettings { get; }

        void WriteToEncryptedFile(string filename);
    }
}
