' Exposes the version and build label text as shared, writable module-level strings.
Imports System
Imports System.Reflection

Public Module CommonAssembly
    Public m_Version As String = "Version: 11.0.79"
    'WMUX BUILD NUMBER:
    Public m_Build As String = "(Build 10116)"
End Module
