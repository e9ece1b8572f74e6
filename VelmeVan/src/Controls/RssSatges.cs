/*
 * Signal-strength levels, from no bars up to five.
 */
namespace VelmeVan.Controls
{
    public enum RssSatges
    {
        Empty,
        OneBar,
        TwoBars,
        ThreeBars,
        FourBars,
        FiveBars
    }
}
