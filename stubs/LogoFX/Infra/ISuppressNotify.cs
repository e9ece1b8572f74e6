// Stands in for LogoFX.Infra.ISuppressNotify (LogoFX library, not served). 016 PreferencesScreenViewModel
// implements it; nothing in the parts calls a member of it, so it carries none.
namespace LogoFX.Infra
{
    /// <summary>Marks a view model whose change notifications may be held back.</summary>
    public interface ISuppressNotify
    {
    }
}
