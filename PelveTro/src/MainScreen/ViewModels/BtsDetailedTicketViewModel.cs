namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// ViewModel for Bts battery state details window.
    /// </summary>
    public class BtsDetailedTicketViewModel : MapItemViewModelBase
    {
    }
}
