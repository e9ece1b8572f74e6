/*
 * Declares a class with only an empty parameterless constructor and no other members.
 */
using Newtonsoft.Json;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuProcessExecutor
    {
        public SwuProcessExecutor()
        {
        }

    }
}
