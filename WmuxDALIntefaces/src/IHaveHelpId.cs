/*
 * Exposes a read-only HelpID string on any type that implements it.
 */
namespace WmuxDALIntefaces
{
    public interface IHaveHelpId
    {
        string HelpID
        {
            get;
        }
    }
}
