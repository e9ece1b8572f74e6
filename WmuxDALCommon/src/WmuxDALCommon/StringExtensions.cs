// The project's string extension that the data layer calls on instances (value.IsNullOrEmpty()).
namespace WmuxDALCommon
{
    public static class StringExtensions
    {
        public static bool IsNullOrEmpty(this string value)
        {
            return string.IsNullOrEmpty(value);
        }
    }
}
