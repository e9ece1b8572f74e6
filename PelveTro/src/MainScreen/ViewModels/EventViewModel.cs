/*
 * Wraps an event log entry for display and picks its text color: the constructor gets the runtime
 * settings from the IoC container and, if a trap severity color entry matches the entry's
 * severity, uses that entry's foreground color.
 */
using System.Linq;
using WmuxDALIntefaces;
using System.Windows.Media;
using LogoFX.ViewModels;
using Caliburn.Micro;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// View model for the EventLogList View.
    /// </summary>    
    public class EventViewModel : ObjectViewModel<IEventLog>
    {
        private IRuntimeSettings m_settings;
        Color m_foreground = Colors.Black;

        /// <summary>
        /// Standard constructor.
        /// </summary>
        /// <param name="eventLog">The Event Log.</param>
        public EventViewModel(IEventLog eventLog)
            : base(eventLog)
        {       
            m_settings = IoC.Get<IRuntimeSettings>();

        


            // Any and then First scan the list twice. The first matching entry wins, and with no
            // match the foreground stays black.
            if (m_settings.TrapSeverityColors.Any(trap => trap.Severity == Model.Severity))
            {
                Foreground = m_settings.TrapSeverityColors.First(trap => trap.Severity == Model.Severity).ForeColor;
            }

        }



        /// <summary>
        /// GettersSetters for the Foreground
        /// </summary>
        public Color Foreground
        {
            get { return m_foreground; }

            set
            {
                m_foreground = value;
                OnPropertyChanged(() => Foreground);
            }
        }
    }
}
