// Missing piece of the project, written from its callers (019 CProductID, 011 frmCnfgMilRT*): the
// ini-file reader under its other name; it reads as CIniFile does.
namespace WmuxCommonCS
{
    public class INIClass : CIniFile
    {
    }
}
