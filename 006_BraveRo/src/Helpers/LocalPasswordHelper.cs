namespace BraveRo.Helpers
{
}
