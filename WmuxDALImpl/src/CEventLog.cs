/*
 * Bindable event log entry: index, time, message, source, Ip and IpV6 are plain properties, while
 * Severity and ForeColor raise a change notification on every set so a view can react to them.
 */
using System.Linq.Expressions;
using System.Windows.Media;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    class CEventLog : Model, IEventLog
    {
        public string Index { get; set; }
        public string DateTime { get; set; }
        public string Message { get; set; }
        public string Source { get; set; }
        public string Ip { get; set; }
        public string IpV6 { get; set; }

        private GlobalConsts.eTrapType m_severity;

        /// <summary>
        /// Notifies even when the same severity is assigned again.
        /// </summary>
        public GlobalConsts.eTrapType Severity
        {
            get { return m_severity;}
            set
            {
                m_severity = value;
                OnPropertyChanged(() => this.Severity);
            }
        }

        private SolidColorBrush m_foreColor;
        public SolidColorBrush ForeColor
        {
            get { return m_foreColor; }
            // Any assignment, including null, stores the value passed in.
            set
            {
                m_foreColor = value;
                OnPropertyChanged(() => this.ForeColor);
            }
        }
    }
}
