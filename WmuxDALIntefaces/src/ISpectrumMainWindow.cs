namespace WmuxDALIntefaces
{
    /// <summary>
    /// The spectrum tool's window, as the window factory opens it (CreateOrShowWindow&lt;ISpectrumMainWindow&gt;).
    /// </summary>
    public interface ISpectrumMainWindow : IMultiWindowItem
    {
    }
}
