Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SeltaVel.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property _1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _1000_16_line_blue() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_1000_16_line_blue", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _1000_16_line_brown() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_1000_16_line_brown", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _1000_16_line_green() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_1000_16_line_green", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _1000_16_line_purple() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_1000_16_line_purple", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _1000_16_line_red() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_1000_16_line_red", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _1000_16_line_yellow() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_1000_16_line_yellow", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _101_119() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_101_119", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _103_27() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_103_27", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _103_56() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_103_56", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _103_66() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_103_66", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _126_2() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_126_2", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _127_9() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_127_9", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _16() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_16", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2_towers() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_2_towers", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _2000_16_generic() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2000_16_generic", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2000_16_line_blue() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2000_16_line_blue", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2000_16_line_brown() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2000_16_line_brown", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2000_16_line_green() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2000_16_line_green", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2000_16_line_purple() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2000_16_line_purple", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2000_16_line_red() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2000_16_line_red", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2000_16_line_yellow() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2000_16_line_yellow", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _246() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_246", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _3() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_3", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _31() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_31", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _4() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_4", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _Exit() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_Exit", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _Stop() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_Stop", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property a() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("a", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Advanced() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Advanced", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Advanced1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Advanced1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property AirMux() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AirMux", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property AirMux16() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AirMux16", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property AirMux162() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AirMux162", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Antenna() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Antenna", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AppIcon() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AppIcon", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property back() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("back", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Backup() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Backup", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property BackupDisabled() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BackupDisabled", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property BackupEnabled() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BackupEnabled", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Chain() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Chain", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Chart() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Chart", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Chart10() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Chart10", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Chart12() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Chart12", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Chart23() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Chart23", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Chart26() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Chart26", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Check() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Check", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property [checked]() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("checked", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property CHECKMRK() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("CHECKMRK", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Clean() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Clean", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property clock() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("clock", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property clock1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("clock1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property clock2() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("clock2", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Close() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Close", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property close1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("close1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Community() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Community", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Conf() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Conf", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Connect() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Connect", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property dateTime() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("dateTime", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property diagblnk() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("diagblnk", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property DOC_REJ() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DOC_REJ", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property DockAtach() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DockAtach", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DockAtach1() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DockAtach1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DockNotAtach() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DockNotAtach", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DockNotAtach1() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DockNotAtach1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Down() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Down", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property down1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("down1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property down2() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("down2", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ERASE01() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ERASE01", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ERASE02() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ERASE02", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property eth() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("eth", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Exclamation() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Exclamation", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Exclamation1() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Exclamation1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EXITB() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("EXITB", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Flag() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Flag", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property GetData() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("GetData", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property gray() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("gray", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property gray2() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("gray2", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property green() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("green", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property HAMMER() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("HAMMER", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Help() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Help", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property IDU() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("IDU", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property idunotok() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("idunotok", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property iduok() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("iduok", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property information() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("information", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Inventory() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Inventory", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend ReadOnly Property key() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("key", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property LBInOff() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LBInOff", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property LinkBig() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("LinkBig", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LinkEncryptedLock() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LinkEncryptedLock", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property LinkLock() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LinkLock", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property LinkMismatchLock() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LinkMismatchLock", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Lock() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Lock", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property lockKey() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("lockKey", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property LockOpen() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LockOpen", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property LockProblem() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("LockProblem", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Login() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Login", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property MultiData() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("MultiData", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property My_Network() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("My_Network", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Not_Connected_16() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Not_Connected_16", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property off1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("off1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property on1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("on1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Open() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Open", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Pane() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Pane", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Pane1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Pane1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property pane11() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("pane11", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Play() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Play", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Play1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Play1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Play2() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Play2", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PLAYD16() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PLAYD16", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PLAYP16() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PLAYP16", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PM() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PM", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PM_1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PM_1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PM_2() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PM_2", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PM_3() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PM_3", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PM_4() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PM_4", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property PM_Threshold() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("PM_Threshold", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property props() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("props", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property rbChecked() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("rbChecked", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property rbUnChecked() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("rbUnChecked", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property red() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("red", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property refresh() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property refresh1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("refresh1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Report() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Report", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property RescueAlarm_Low() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("RescueAlarm_Low", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property resize() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("resize", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property restore3() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("restore3", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ring() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ring", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ring16x16() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ring16x16", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property rss_error() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rss_error", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rss_warning() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rss_warning", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property save1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("save1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property save11() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("save11", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SINEWAVE() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SINEWAVE", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SoundOff() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SoundOff", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SoundOn() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SoundOn", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property speakerOff() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("speakerOff", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property speakerOn() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("speakerOn", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property system() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("system", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property table() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("table", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property TDM_service() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TDM_service", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Thresholds() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Thresholds", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TIMER01() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TIMER01", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ToTable() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ToTable", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property tower_A() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tower_A", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tower_A_Small() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tower_A_Small", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tower_B() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tower_B", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tower_B_Small() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("tower_B_Small", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Up() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Up", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property UP1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("UP1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property up2() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("up2", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Upload() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Upload", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property WEBFILE() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("WEBFILE", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Wiz() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Wiz", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property WKey() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("WKey", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SeltaVel_off1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SeltaVel_off1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SeltaVel_on1() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SeltaVel_on1", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property yellow() As Global.System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("yellow", resourceCulture)
                Return CType(obj, Global.System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
