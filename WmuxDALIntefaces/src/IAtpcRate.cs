/*
 * Pairs a rate value with a settable RSS display text.
 */
namespace WmuxDALIntefaces
{
    public interface IAtpcRate
    {
        int RateValue { get; }

        string DisplayRssValue { get; set; }
    }
}
