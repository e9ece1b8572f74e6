// Stands in for Xceed.Wpf.Toolkit's MessageBox: Show(text) shows a modal message box and returns the
// button pressed (here through WPF's own message box).
using System.Windows;

namespace Xceed.Wpf.Toolkit
{
    public static class MessageBox
    {
        public static MessageBoxResult Show(string messageText)
        {
            return System.Windows.MessageBox.Show(messageText);
        }
    }
}
