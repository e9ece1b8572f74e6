/*
 * Holds recent trap events in a list created empty at construction; the interface map is not
 * created here and stays null until code in this assembly assigns it.
 */
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
	[SuppressMessage("Microsoft.Design", "CA1063:ImplementIDisposableCorrectly")]
    public class CEventsTable : IRecentEvents
    {
        public CEventsTable()
        {
            TrapTable = new List<STrap>();
        }

        #region Implementation of IRecentEvents

        internal int Counter { get; set; }
		
        public List<STrap> TrapTable { get; internal set; }
		
        public Dictionary<int, string> InterfaceTable { get; internal set; }

        #endregion
    }
}
