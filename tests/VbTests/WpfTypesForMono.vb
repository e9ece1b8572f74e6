Imports System.Globalization
Imports System.Reflection
Imports System.Reflection.Emit

''' <summary>
''' Mono has no WPF, but the signatures of IRuntimeSettings (005) and some fields of the business
''' logic (019 CHSSState's converters) name WPF types; Mono crashes or stops at them. As the C# tests
''' do (tests/UnitTests, WpfTypesForMono), this hands Mono the few WPF types those signatures name,
''' made at run time, when one of the project's assemblies asks for PresentationCore or
''' PresentationFramework. Where WPF is installed the real assemblies load and this is never asked.
''' Visual Basic has no module initializer, so the link fixture calls Offer first.
''' </summary>
Friend NotInheritable Class WpfTypesForMono
    Private Shared ReadOnly Made As New Dictionary(Of String, Assembly)
    Private Shared s_offered As Boolean

    Public Shared Sub Offer()
        SyncLock Made
            If s_offered Then Return
            s_offered = True
        End SyncLock
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf Resolve
    End Sub

    Private Shared Function Resolve(ByVal sender As Object, ByVal e As ResolveEventArgs) As Assembly
        Dim name As String = New AssemblyName(e.Name).Name
        Dim by As String = If(e.RequestingAssembly Is Nothing, Nothing, e.RequestingAssembly.GetName().Name)
        If (name <> "PresentationCore" AndAlso name <> "PresentationFramework") OrElse
           (by <> "WmuxCommonCS" AndAlso by <> "WmuxDALCommon" AndAlso by <> "WmuxBusinessLogic") Then
            Return Nothing
        End If
        SyncLock Made
            Dim assembly As Assembly = Nothing
            If Not Made.TryGetValue(name, assembly) Then
                assembly = Make(name)
                Made(name) = assembly
            End If
            Return assembly
        End SyncLock
    End Function

    Private Shared Function Make(ByVal name As String) As Assembly
        Dim assembly As AssemblyBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName(name) With {.Version = New Version(4, 0, 0, 0)}, AssemblyBuilderAccess.Run)
        Dim [module] As ModuleBuilder = assembly.DefineDynamicModule(name)
        If name = "PresentationCore" Then
            Dim color As TypeBuilder = [module].DefineType("System.Windows.Media.Color", TypeAttributes.Public Or TypeAttributes.Sealed Or TypeAttributes.SequentialLayout, GetType(ValueType))
            For Each channel As String In {"A", "R", "G", "B"}
                color.DefineField(channel, GetType(Byte), FieldAttributes.Public)
            Next
            color.CreateType()
            ' 008's HssProtocolsConverter (025's HSM status) answers a Visibility.
            Dim visibility As EnumBuilder = [module].DefineEnum("System.Windows.Visibility", TypeAttributes.Public, GetType(Byte))
            visibility.DefineLiteral("Visible", CByte(0))
            visibility.DefineLiteral("Hidden", CByte(1))
            visibility.DefineLiteral("Collapsed", CByte(2))
            visibility.CreateType()
        Else
            Dim result As EnumBuilder = [module].DefineEnum("System.Windows.MessageBoxResult", TypeAttributes.Public, GetType(Integer))
            result.DefineLiteral("None", 0)
            result.DefineLiteral("OK", 1)
            result.DefineLiteral("Cancel", 2)
            result.DefineLiteral("Yes", 6)
            result.DefineLiteral("No", 7)
            result.CreateType()
            Converter([module], "System.Windows.Data.IValueConverter", GetType(Object))
            Converter([module], "System.Windows.Data.IMultiValueConverter", GetType(Object()))
        End If
        Return assembly
    End Function

    ''' <summary>object Convert(value(s), Type, object, CultureInfo); ConvertBack(object, Type or Type[], object, CultureInfo).</summary>
    Private Shared Sub Converter(ByVal [module] As ModuleBuilder, ByVal name As String, ByVal values As Type)
        Dim type As TypeBuilder = [module].DefineType(name, TypeAttributes.Public Or TypeAttributes.Interface Or TypeAttributes.Abstract)
        Const abstractMethod As MethodAttributes = MethodAttributes.Public Or MethodAttributes.Abstract Or MethodAttributes.Virtual Or MethodAttributes.HideBySig Or MethodAttributes.NewSlot
        type.DefineMethod("Convert", abstractMethod, GetType(Object), {values, GetType(Type), GetType(Object), GetType(CultureInfo)})
        type.DefineMethod("ConvertBack", abstractMethod, values, {GetType(Object), If(values Is GetType(Object), GetType(Type), GetType(Type())), GetType(Object), GetType(CultureInfo)})
        type.CreateType()
    End Sub
End Class
