using System.Runtime.InteropServices;

namespace mshtml
{
    /// <summary>COM interop declaration of the MSHTML base document interface that IHTMLDocument2 extends.</summary>
    [ComImport]
    [Guid("626FC520-A41E-11CF-A731-00A0C9082637")]
    [TypeIdentifier]
    public interface IHTMLDocument
    {
    }
}
