/*
 * Declares an empty helper class with no members. Nothing here runs.
 */
using System.Windows;

namespace BraveRo.Helpers
{
    public class TouchKeyboardForWin8Helper
    {


    }
}
