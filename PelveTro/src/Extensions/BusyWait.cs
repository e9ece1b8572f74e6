using System.Windows;
using System.Windows.Controls;

namespace PelveTro.Extensions
{
    /// <summary>
    /// The busy indicator of the long operations: a progress bar whose value ProgressReporterBehavior
    /// sets from the progress reporter that a view model registers.
    /// </summary>
    public class BusyWait : ContentControl
    {
        public static readonly DependencyProperty ProgressBarValueProperty =
            DependencyProperty.Register("ProgressBarValue", typeof(int), typeof(BusyWait), new PropertyMetadata(0, OnProgressChanged));

        private readonly ProgressBar _progressBar = new ProgressBar { Minimum = 0, Maximum = 100, Height = 16, MinWidth = 120 };

        public BusyWait()
        {
            Content = _progressBar;
        }

        public int ProgressBarValue
        {
            get { return (int)GetValue(ProgressBarValueProperty); }
            set { SetValue(ProgressBarValueProperty, value); }
        }

        private static void OnProgressChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ((BusyWait)d)._progressBar.Value = (int)e.NewValue;
        }
    }
}
