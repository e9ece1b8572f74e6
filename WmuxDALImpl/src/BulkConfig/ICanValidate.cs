/*
 * Contract for objects that check a MIB value string and report errors.
 */
namespace WmuxDALImpl.BulkConfig
{
    internal interface ICanValidate
    {
        bool IsValid { get; }
        string ErrorDescription { get; }
        void Validate(string mibValue);
    }
}
