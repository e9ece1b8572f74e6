/*
 * Web updates contract: page and browser visibility, clear, and the source, parameter bytes and
 * data of the updates.
 */
using WmuxCommonCS;


namespace WmuxDALIntefaces
{
    public interface IWebUpdatesManager
    {
        bool DefaultPageVisibility { get; set; }       
        bool BrowserVisibility { get; }       
        void Clear();
        
        string UpdatesSource { get; }
        byte[] UpdatesParameters { get; }
        SUpdatesData UpdatesData { get; }
    }
}
