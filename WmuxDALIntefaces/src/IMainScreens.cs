namespace WmuxDALIntefaces
{
    // The main screens of 016 by device kind, as 004's shell asks for them (IPelveTroProvider.
    // GetMainScreenWindow<T>) and recognises its active screen (title icon, exit checks).

    /// <summary>The sector (point-to-multipoint HBS) main screen.</summary>
    public interface IMainScreenPtMp
    {
    }

    /// <summary>The main screen of an HSU reached directly (CPE-direct).</summary>
    public interface IMainScreenPtMpDirect
    {
    }

    /// <summary>The sync-unit main screen.</summary>
    public interface IMainScreenSync
    {
    }

    /// <summary>The point-to-point main screen.</summary>
    public interface IPointToPointScreenView
    {
    }

    /// <summary>A window hosting a Windows Forms dialog (software upgrade) in the WPF program.</summary>
    public interface IWFHostScreenViewModel
    {
    }

    /// <summary>A dialog that the user works in (the service-categories dialogs that the BTS panel opens).</summary>
    public interface IUserInterface
    {
    }
}
