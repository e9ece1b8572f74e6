// Stands in for LogoFX.Localization.LocalizationManager (LogoFX library, not served).
using System;
using System.ComponentModel;
using System.Globalization;
using System.Threading;

namespace LogoFX.Localization
{
    /// <summary>
    /// Holds the culture that the user interface's texts are shown in. Setting CurrentCulture sets
    /// the UI culture of the calling thread and the default for new threads, and raises
    /// PropertyChanged so that views can reload their texts.
    /// </summary>
    public sealed class LocalizationManager : INotifyPropertyChanged
    {
        private static readonly LocalizationManager _instance = new LocalizationManager();
        private CultureInfo _currentCulture = Thread.CurrentThread.CurrentUICulture;

        private LocalizationManager() { }

        public static LocalizationManager Instance
        {
            get { return _instance; }
        }

        /// <summary>Gives the paths of the assemblies that hold the texts to localize.</summary>
        public static Func<string[]> GetAssemblyNames { get; set; }

        public CultureInfo CurrentCulture
        {
            get { return _currentCulture; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException(nameof(value));
                _currentCulture = value;
                Thread.CurrentThread.CurrentUICulture = value;
                CultureInfo.DefaultThreadCurrentUICulture = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(CurrentCulture)));
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
