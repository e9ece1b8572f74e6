// UnsupportedVersionViewModel imports WmuxLogin.Annotations for [NotNull]; the attribute is JetBrains.Annotations'
// (the served package, imported for the whole project in WmuxLogin.csproj).
namespace WmuxLogin.Annotations { }
