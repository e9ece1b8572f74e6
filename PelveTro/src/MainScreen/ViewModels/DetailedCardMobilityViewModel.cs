namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// ViewModel for cards mobility tab window.
    /// </summary>
    public class DetailedCardMobilityViewModel : MapItemViewModelBase
    {
    }
}
