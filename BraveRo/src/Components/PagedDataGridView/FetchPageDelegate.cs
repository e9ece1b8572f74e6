using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Reflection.Emit;
using System.Collections;

namespace BraveRo.Components.PagedDataGridView
{
    /// <summary>
    /// Page fetch delegate.
    /// </summary>
    /// <typeparam name="T"></typeparam>
    /// <param name="pageNumber"></param>
    /// <param name="pageSize"></param>
    /// <returns></returns>
    public delegate IList<T> FetchPageDelegate<T>(int pageNumber, int pageSize);
}
