/*
 * Exposes a throughput source as Upload and Download values capped at its capacity limit, and
 * relays the source's throughput change events as changes to those two properties. The constructor
 * subscribes and Dispose unsubscribes, so an instance stays attached to the source until Dispose
 * is called.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class HsuResource : Model, IHsuResource
    {
        protected readonly IThroughput m_thput;
        
        public HsuResource(IThroughput thput)
        {
            m_thput = thput;
            m_thput.PropertyChanged += ThputPropertyChanged;
        }

        private void ThputPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only these two names are relayed. Any other property change on the source,
            // CapacityLimit included, raises nothing here.
            switch (e.PropertyName)
            {
                case "ULThroughput":
                    OnPropertyChanged(() => Upload);
                    return;
                case "DLThroughput":
                    OnPropertyChanged(()=> Download);
                    return;
            }
        }

        /// <summary>
        /// A negative throughput is passed on as -1. Otherwise the value is capped at CapacityLimit
        /// divided by 1000 and rounded to one decimal; for example, a limit of 25000 and a
        /// throughput of 30 give 25.
        /// </summary>
        public virtual double Upload
        {
            get
            {
                if (m_thput.ULThroughput < 0)
                {
                    return -1;
                }
                return Math.Min(m_thput.ULThroughput, Math.Round(m_thput.CapacityLimit / 1000.0, 1));
            }
        }

        public virtual double Download
        {
            get
            {
                if (m_thput.DLThroughput < 0)
                {
                    return -1;
                }
                return Math.Min(m_thput.DLThroughput, Math.Round(m_thput.CapacityLimit / 1000.0, 1));
            }
        }

        public bool IsRegistered { get; internal set; }
        
        public void Dispose()
        {
            if (m_thput != null)
            {
                m_thput.PropertyChanged -= ThputPropertyChanged;
            }
        }
    }
}
