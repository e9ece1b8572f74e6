/*
 * Pairs an alert's text with the name of its node.
 */
namespace WmuxDALIntefaces
{
    public interface IAlert
    {
        string AlertStr { get; }

        string NodeName { get; }
    }
}
