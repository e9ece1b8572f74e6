using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace mshtml
{
    /// <summary>
    /// For small index numbers, this returns the window objects in the frame. For large numbers (in another domain), this returns the OLE WindowProxy of the document in the frame.
    /// </summary>
    [ComImport]
    [Guid("332C4426-26CB-11D0-B483-00C04FD90119")]
    [TypeIdentifier]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    [DefaultMember("item")]
    public interface IHTMLFramesCollection2
    {
        /// <param name="pvarIndex">
        /// Type: VARIANT*
        /// The frame index number.
        /// </param>
        /// <returns>
        /// Type: WindowProxy**
        /// Custom interface that represents the specified frameWindow or window proxy object.
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0)]
        object item([In][MarshalAs(UnmanagedType.Struct)] ref object pvarIndex);
    }

    /// <summary>
    /// Represents a browser window or frame that displays a document. This object is the collection of all window objects, plus the global namespace for everything in the renderer.
    /// </summary>
    [ComImport]
    [Guid("332C4427-26CB-11D0-B483-00C04FD90119")]
    [TypeIdentifier]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [DefaultMember("item")]
    public interface IHTMLWindow2 : IHTMLFramesCollection2
    {
        /// <summary>
        /// Redeclared with the same DispId 0 so the member stays reachable through this interface's
        /// dispatch calls.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(0)]
        new object item([In][MarshalAs(UnmanagedType.Struct)] ref object pvarIndex);

        /// <param name="code">
        /// Type: BSTR
        /// A string indicating the script code to execute.
        /// </param>
        /// <param name="language">
        /// Type: BSTR
        /// A string indicating the language of the script code.
        /// </param>
        /// <returns>
        /// Type: VARIANT*
        /// The result of the script execution.
        /// </returns>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1165)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object execScript([In] [MarshalAs(UnmanagedType.BStr)] string code, [In] [MarshalAs(UnmanagedType.BStr)] string language = "JScript");
    }
}
