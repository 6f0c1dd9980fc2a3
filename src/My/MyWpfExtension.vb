' Makes application-wide objects reachable through the My namespace in a WPF project, and gives
' lazy, cached access to the project's windows through My.Windows. The Computer, User, Log and
' Windows properties return whatever GetInstance on their provider field yields, while Application
' casts the running WPF application object to the project's own Application type. MyWindows keeps
' one public field per window type. A property getter builds its window on first read through
' Create__Instance__ and stores it, and setting the property to Nothing clears the stored
' reference so the next read builds a new one. A per-thread table of types under construction
' stops a window's constructor from reading its own My.Windows property, and everything here
' compiles only when the _MyType constant differs from "Empty".
#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF projects.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' The four provider fields are set up with the module and back the Computer, User, Log and
        ''' Windows properties; none of the wrapped objects is built here, and when each one is
        ''' built and whether it is reused is up to the provider's GetInstance.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)
        ''' <summary>
        ''' Window references are instance fields of MyWindows, so windows cached through the
        ''' MyWindows object this provider returns are only visible through that same object.
        ''' </summary>
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        ''' <summary>
        ''' Returns information about the current application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Application() As Application
            Get
                ' CType here converts the reference without building anything: when
                ' System.Windows.Application.Current is Nothing the property returns Nothing, and
                ' when the running application object is not the project's Application type the
                ' cast throws InvalidCastException.
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property
        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                ' The result and its lifetime come entirely from s_Computer.GetInstance; this
                ' getter adds no caching or checks of its own.
                Return s_Computer.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns information for the current Web user.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                ' Like Computer, this only forwards to s_User; nothing ties the returned User
                ' object to the WPF Application object returned above.
                Return s_User.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Returns the application log object.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                ' Code writing through My.Log goes to the Log instance s_Log hands back at the
                ' time of the call, so any per-thread or per-call behaviour comes from that
                ' provider and not from this getter.
                Return s_Log.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Provides access to Forms added to this project.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                ' DebuggerHidden makes the debugger step over this getter, so stepping into
                ' My.Windows.Login, for example, goes straight to the window property; the
                ' MyWindows object itself comes from s_Windows.
                Return s_Windows.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Provides strongly typed access to all Windows in the application.
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        <Global.System.Runtime.CompilerServices.CompilerGenerated()> _
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        Friend NotInheritable Class MyWindows

            ''' <summary>
            ''' Backing field for AfzoodanAza. It is Public, so code can read or assign it directly,
            ''' which skips both the lazy creation in the getter and the Nothing-only rule in the
            ''' setter; EditorBrowsable Never only hides it from IntelliSense and does not restrict
            ''' access.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_AfzoodanAza As AfzoodanAza

            ''' <summary>
            ''' The CA1811 suppression keeps code analysis from flagging the property when nothing
            ''' in the project reads it; the window properties below carry the same attribute.
            ''' </summary>
            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property AfzoodanAza() As AfzoodanAza
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Create__Instance__ hands back the field unchanged when it already holds a
                    ' window and constructs a new AfzoodanAza only when it is Nothing; writing the
                    ' result back is what caches it, so the first read builds the window and later
                    ' reads return that same object.
                    m_AfzoodanAza = Create__Instance__(Of AfzoodanAza)(m_AfzoodanAza)
                    Return m_AfzoodanAza
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As AfzoodanAza)
                    ' Assigning the object already cached is a no-op, and so is assigning Nothing
                    ' while nothing is cached, because Nothing Is Nothing is True; the Nothing
                    ' test below therefore only runs when there is a window to drop.
                    If value Is m_AfzoodanAza Then Return
                    If value Is Nothing Then
                        ' Dispose__Instance__ only sets the field to Nothing through its ByRef
                        ' parameter. The AfzoodanAza window itself is not closed, so if it is open
                        ' it stays open while the next read of the property builds a second one.
                        Me.Dispose__Instance__(Of AfzoodanAza)(m_AfzoodanAza)
                        Return
                    End If
                    ' A non-Nothing value that differs from the cached window is rejected, so
                    ' windows enter this property only by being built in the getter; assigning New
                    ' AfzoodanAza() here, for instance, throws ArgumentException even while the
                    ' field is Nothing.
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            ''' <summary>
            ''' Holds the AkharinVazeyat window after the property has first been read; it is
            ''' Nothing before that and again after the property is set to Nothing.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_AkharinVazeyat As AkharinVazeyat

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property AkharinVazeyat() As AkharinVazeyat
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Trace: the first read passes Nothing, so Create__Instance__ runs New
                    ' AkharinVazeyat() and the assignment stores it; a second read passes that
                    ' stored object in and gets it back untouched, with no constructor call.
                    m_AkharinVazeyat = Create__Instance__(Of AkharinVazeyat)(m_AkharinVazeyat)
                    Return m_AkharinVazeyat
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As AkharinVazeyat)
                    If value Is m_AkharinVazeyat Then Return
                    If value Is Nothing Then
                        ' After this, m_AkharinVazeyat is Nothing, so the next read of
                        ' AkharinVazeyat goes back through Create__Instance__ and constructs a
                        ' fresh window.
                        Me.Dispose__Instance__(Of AkharinVazeyat)(m_AkharinVazeyat)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_BazyabiRamzOboor As BazyabiRamzOboor

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property BazyabiRamzOboor() As BazyabiRamzOboor
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' If the BazyabiRamzOboor constructor throws, the exception leaves
                    ' Create__Instance__ before this assignment runs, so the field stays Nothing
                    ' and the next read tries the construction again.
                    m_BazyabiRamzOboor = Create__Instance__(Of BazyabiRamzOboor)(m_BazyabiRamzOboor)
                    Return m_BazyabiRamzOboor
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As BazyabiRamzOboor)
                    If value Is m_BazyabiRamzOboor Then Return
                    If value Is Nothing Then
                        ' Clearing is the way to get a new BazyabiRamzOboor once the cached one
                        ' has been closed. Without it the getter keeps returning the closed
                        ' object, and a closed WPF Window cannot be shown again.
                        Me.Dispose__Instance__(Of BazyabiRamzOboor)(m_BazyabiRamzOboor)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_EntekhabRokhdadHa As EntekhabRokhdadHa

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property EntekhabRokhdadHa() As EntekhabRokhdadHa
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Reading this property from inside the EntekhabRokhdadHa constructor throws
                    ' InvalidOperationException. At that moment the field is still Nothing, so
                    ' Create__Instance__ would attempt another construction and instead finds the
                    ' type in its per-thread table.
                    m_EntekhabRokhdadHa = Create__Instance__(Of EntekhabRokhdadHa)(m_EntekhabRokhdadHa)
                    Return m_EntekhabRokhdadHa
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As EntekhabRokhdadHa)
                    ' Setting EntekhabRokhdadHa to the value just read from it passes this
                    ' identity check and changes nothing.
                    If value Is m_EntekhabRokhdadHa Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of EntekhabRokhdadHa)(m_EntekhabRokhdadHa)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ErsalBazkhord As ErsalBazkhord

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ErsalBazkhord() As ErsalBazkhord
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Reading ErsalBazkhord from another window's constructor is allowed, because
                    ' only types currently being built on this thread are blocked; the
                    ' ErsalBazkhord window is built inside that outer construction and cached
                    ' here.
                    m_ErsalBazkhord = Create__Instance__(Of ErsalBazkhord)(m_ErsalBazkhord)
                    Return m_ErsalBazkhord
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As ErsalBazkhord)
                    If value Is m_ErsalBazkhord Then Return
                    If value Is Nothing Then
                        ' Code that assigns m_ErsalBazkhord directly to another ErsalBazkhord
                        ' bypasses this setter, and the getter then returns that object, since
                        ' Create__Instance__ only replaces Nothing.
                        Me.Dispose__Instance__(Of ErsalBazkhord)(m_ErsalBazkhord)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ErsalPayam As ErsalPayam

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ErsalPayam() As ErsalPayam
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_ErsalPayam = Create__Instance__(Of ErsalPayam)(m_ErsalPayam)
                    Return m_ErsalPayam
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As ErsalPayam)
                    If value Is m_ErsalPayam Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of ErsalPayam)(m_ErsalPayam)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_EtelaatHesab As EtelaatHesab

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property EtelaatHesab() As EtelaatHesab
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' The field is written on every read, even when Create__Instance__ returns the
                    ' object already stored, so a read never leaves the field different from what
                    ' it returns.
                    m_EtelaatHesab = Create__Instance__(Of EtelaatHesab)(m_EtelaatHesab)
                    Return m_EtelaatHesab
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As EtelaatHesab)
                    If value Is m_EtelaatHesab Then Return
                    If value Is Nothing Then
                        ' Only the reference held by MyWindows is dropped; other variables that
                        ' still point at the old EtelaatHesab keep it alive and usable.
                        Me.Dispose__Instance__(Of EtelaatHesab)(m_EtelaatHesab)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ExportShomareh As ExportShomareh

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ExportShomareh() As ExportShomareh
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_ExportShomareh = Create__Instance__(Of ExportShomareh)(m_ExportShomareh)
                    Return m_ExportShomareh
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As ExportShomareh)
                    ' While ExportShomareh is still being constructed its field is Nothing, so
                    ' setting the property to Nothing from inside that constructor returns here
                    ' with no effect.
                    If value Is m_ExportShomareh Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of ExportShomareh)(m_ExportShomareh)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_HamahangSaziSMS As HamahangSaziSMS

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property HamahangSaziSMS() As HamahangSaziSMS
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' The generic argument fixes the window type, so while HamahangSaziSMS is
                    ' being built its entry in the per-thread table is separate from any other
                    ' window type's entry.
                    m_HamahangSaziSMS = Create__Instance__(Of HamahangSaziSMS)(m_HamahangSaziSMS)
                    Return m_HamahangSaziSMS
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As HamahangSaziSMS)
                    If value Is m_HamahangSaziSMS Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of HamahangSaziSMS)(m_HamahangSaziSMS)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ImportFromGoogleCalendar As ImportFromGoogleCalendar

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ImportFromGoogleCalendar() As ImportFromGoogleCalendar
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' The constructor runs on the first read of this property, not when MyWindows
                    ' is created, so none of its work happens until something reads
                    ' My.Windows.ImportFromGoogleCalendar.
                    m_ImportFromGoogleCalendar = Create__Instance__(Of ImportFromGoogleCalendar)(m_ImportFromGoogleCalendar)
                    Return m_ImportFromGoogleCalendar
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As ImportFromGoogleCalendar)
                    If value Is m_ImportFromGoogleCalendar Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of ImportFromGoogleCalendar)(m_ImportFromGoogleCalendar)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ImportShomareh As ImportShomareh

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ImportShomareh() As ImportShomareh
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Chains that loop back are also caught. If ImportShomareh's constructor reads
                    ' a window whose constructor reads ImportShomareh, the inner read finds
                    ' ImportShomareh still in the table and throws.
                    m_ImportShomareh = Create__Instance__(Of ImportShomareh)(m_ImportShomareh)
                    Return m_ImportShomareh
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As ImportShomareh)
                    If value Is m_ImportShomareh Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of ImportShomareh)(m_ImportShomareh)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            ''' <summary>
            ''' Stays Nothing until Login is read through the property, so reading this field
            ''' directly before then yields Nothing rather than a window.
            ''' </summary>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Login As Login

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property Login() As Login
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_Login = Create__Instance__(Of Login)(m_Login)
                    Return m_Login
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As Login)
                    If value Is m_Login Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of Login)(m_Login)
                        Return
                    End If
                    ' The message is the same across the setters, so the ArgumentException does
                    ' not name which window property was assigned; the stack trace shows that.
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_LoginGoogleAccount As LoginGoogleAccount

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property LoginGoogleAccount() As LoginGoogleAccount
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_LoginGoogleAccount = Create__Instance__(Of LoginGoogleAccount)(m_LoginGoogleAccount)
                    Return m_LoginGoogleAccount
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As LoginGoogleAccount)
                    If value Is m_LoginGoogleAccount Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of LoginGoogleAccount)(m_LoginGoogleAccount)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_MainWindow As MainWindow

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property MainWindow() As MainWindow
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' This getter does not consult Application.Current.MainWindow; it builds its
                    ' own MainWindow with New when its field is Nothing, so the object returned
                    ' can differ from the window the WPF application treats as its main window.
                    m_MainWindow = Create__Instance__(Of MainWindow)(m_MainWindow)
                    Return m_MainWindow
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As MainWindow)
                    If value Is m_MainWindow Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of MainWindow)(m_MainWindow)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_MoarrefyBeDoostan As MoarrefyBeDoostan

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property MoarrefyBeDoostan() As MoarrefyBeDoostan
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_MoarrefyBeDoostan = Create__Instance__(Of MoarrefyBeDoostan)(m_MoarrefyBeDoostan)
                    Return m_MoarrefyBeDoostan
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As MoarrefyBeDoostan)
                    If value Is m_MoarrefyBeDoostan Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of MoarrefyBeDoostan)(m_MoarrefyBeDoostan)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ModireyatGoroohHa As ModireyatGoroohHa

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ModireyatGoroohHa() As ModireyatGoroohHa
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' The getter itself calls neither Show nor ShowDialog; it only constructs and
                    ' caches ModireyatGoroohHa, and displaying it is left to the caller.
                    m_ModireyatGoroohHa = Create__Instance__(Of ModireyatGoroohHa)(m_ModireyatGoroohHa)
                    Return m_ModireyatGoroohHa
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As ModireyatGoroohHa)
                    If value Is m_ModireyatGoroohHa Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of ModireyatGoroohHa)(m_ModireyatGoroohHa)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_ModiryatShahrHa As ModiryatShahrHa

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property ModiryatShahrHa() As ModiryatShahrHa
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_ModiryatShahrHa = Create__Instance__(Of ModiryatShahrHa)(m_ModiryatShahrHa)
                    Return m_ModiryatShahrHa
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As ModiryatShahrHa)
                    If value Is m_ModiryatShahrHa Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of ModiryatShahrHa)(m_ModiryatShahrHa)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_NamayeshOwghatSharee As NamayeshOwghatSharee

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property NamayeshOwghatSharee() As NamayeshOwghatSharee
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_NamayeshOwghatSharee = Create__Instance__(Of NamayeshOwghatSharee)(m_NamayeshOwghatSharee)
                    Return m_NamayeshOwghatSharee
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As NamayeshOwghatSharee)
                    If value Is m_NamayeshOwghatSharee Then Return
                    If value Is Nothing Then
                        ' Clearing this field leaves the per-thread creation table untouched,
                        ' because the table holds a type only while its constructor runs.
                        Me.Dispose__Instance__(Of NamayeshOwghatSharee)(m_NamayeshOwghatSharee)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_Payam As Payam

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property Payam() As Payam
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Payam, like the other windows here, is a single cached instance per
                    ' MyWindows object. To show two Payam windows at once, code must construct the
                    ' second with New rather than through this property.
                    m_Payam = Create__Instance__(Of Payam)(m_Payam)
                    Return m_Payam
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As Payam)
                    If value Is m_Payam Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of Payam)(m_Payam)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_PrintPreview As PrintPreview

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property PrintPreview() As PrintPreview
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_PrintPreview = Create__Instance__(Of PrintPreview)(m_PrintPreview)
                    Return m_PrintPreview
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As PrintPreview)
                    If value Is m_PrintPreview Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of PrintPreview)(m_PrintPreview)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_SabtVaVirayeshTelephone As SabtVaVirayeshTelephone

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property SabtVaVirayeshTelephone() As SabtVaVirayeshTelephone
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' The same cached SabtVaVirayeshTelephone object is returned whichever thread
                    ' reads it, because the field belongs to the MyWindows instance rather than to
                    ' a thread; only the creation table is per thread.
                    m_SabtVaVirayeshTelephone = Create__Instance__(Of SabtVaVirayeshTelephone)(m_SabtVaVirayeshTelephone)
                    Return m_SabtVaVirayeshTelephone
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As SabtVaVirayeshTelephone)
                    If value Is m_SabtVaVirayeshTelephone Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of SabtVaVirayeshTelephone)(m_SabtVaVirayeshTelephone)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_sysTrayIcon As sysTrayIcon

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property sysTrayIcon() As sysTrayIcon
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' The property and field names keep the type's lowercase spelling. Like the
                    ' other entries, sysTrayIcon must derive from System.Windows.Window and have a
                    ' public parameterless constructor to satisfy Create__Instance__'s constraint.
                    m_sysTrayIcon = Create__Instance__(Of sysTrayIcon)(m_sysTrayIcon)
                    Return m_sysTrayIcon
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As sysTrayIcon)
                    If value Is m_sysTrayIcon Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of sysTrayIcon)(m_sysTrayIcon)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_TaghirRamzOboor As TaghirRamzOboor

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property TaghirRamzOboor() As TaghirRamzOboor
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_TaghirRamzOboor = Create__Instance__(Of TaghirRamzOboor)(m_TaghirRamzOboor)
                    Return m_TaghirRamzOboor
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As TaghirRamzOboor)
                    If value Is m_TaghirRamzOboor Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of TaghirRamzOboor)(m_TaghirRamzOboor)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_TaghirRang As TaghirRang

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property TaghirRang() As TaghirRang
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_TaghirRang = Create__Instance__(Of TaghirRang)(m_TaghirRang)
                    Return m_TaghirRang
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As TaghirRang)
                    If value Is m_TaghirRang Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of TaghirRang)(m_TaghirRang)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_TaghirRangHayTaghvim As TaghirRangHayTaghvim

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property TaghirRangHayTaghvim() As TaghirRangHayTaghvim
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_TaghirRangHayTaghvim = Create__Instance__(Of TaghirRangHayTaghvim)(m_TaghirRangHayTaghvim)
                    Return m_TaghirRangHayTaghvim
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As TaghirRangHayTaghvim)
                    If value Is m_TaghirRangHayTaghvim Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of TaghirRangHayTaghvim)(m_TaghirRangHayTaghvim)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_TashakorAz As TashakorAz

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property TashakorAz() As TashakorAz
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_TashakorAz = Create__Instance__(Of TashakorAz)(m_TashakorAz)
                    Return m_TashakorAz
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As TashakorAz)
                    If value Is m_TashakorAz Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of TashakorAz)(m_TashakorAz)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_TatyliHa As TatyliHa

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property TatyliHa() As TatyliHa
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    m_TatyliHa = Create__Instance__(Of TatyliHa)(m_TatyliHa)
                    Return m_TatyliHa
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As TatyliHa)
                    If value Is m_TatyliHa Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of TatyliHa)(m_TatyliHa)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public m_wMinCal As wMinCal

            <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
            Public Property wMinCal() As wMinCal
                <Global.System.Diagnostics.DebuggerHidden()> _
                Get
                    ' Within this class, only window types named in a field and property pair like
                    ' this one are reachable through My.Windows; adding a window means repeating
                    ' the field, getter and setter with the new type.
                    m_wMinCal = Create__Instance__(Of wMinCal)(m_wMinCal)
                    Return m_wMinCal
                End Get
                <Global.System.Diagnostics.DebuggerHidden()> _
                Set(ByVal value As wMinCal)
                    If value Is m_wMinCal Then Return
                    If value Is Nothing Then
                        Me.Dispose__Instance__(Of wMinCal)(m_wMinCal)
                        Return
                    End If
                    Throw New System.ArgumentException("Property can only be set to Nothing")
                End Set
            End Property

            ''' <summary>
            ''' Per-thread table of window types whose construction is under way through this class.
            ''' Because the field is ThreadStatic, each thread sees its own table, starting as
            ''' Nothing, so a window type being built on one thread never blocks another thread.
            ''' </summary>
            <Global.System.ThreadStatic()> Shared s_WindowBeingCreated As Global.System.Collections.Hashtable

            ''' <summary>
            ''' Shared, so it touches no instance state: it takes the caller's current field value,
            ''' and the caller stores the result. The constraint requires a public parameterless
            ''' constructor and a System.Windows.Window base, which permits New T() below and keeps
            ''' non-window types out.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal Instance As T) As T
                ' A non-Nothing instance skips straight to the final Return, so the per-thread
                ' table is only consulted when a window must actually be built.
                If Instance Is Nothing Then
                    If s_WindowBeingCreated IsNot Nothing Then
                        ' A hit means this call came from inside T's own constructor on this
                        ' thread, for instance MainWindow's constructor reading
                        ' My.Windows.MainWindow. The cached field is still Nothing then, because
                        ' it is written only after New T() returns. Without this throw the getter
                        ' would construct another MainWindow whose constructor would do the same,
                        ' recursing until the stack overflowed.
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then Throw New Global.System.InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                    Else
                        ' The table is made once per thread on first need and kept afterwards;
                        ' entries are added and removed, but the Hashtable is never set back to
                        ' Nothing.
                        s_WindowBeingCreated = New Global.System.Collections.Hashtable
                    End If
                    ' The type is recorded before the constructor runs so that the check above can
                    ' see re-entry from inside that constructor, and removed once it ends, so a
                    ' later creation of that type on this thread builds a fresh window.
                    ' Hashtable.Add throws on a duplicate key, but the ContainsKey test above has
                    ' already ruled that out.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    ' Nesting of different types works. If MainWindow's constructor reads
                    ' My.Windows.Login, the table holds MainWindow, then MainWindow and Login;
                    ' Login is built and its entry removed, and MainWindow's entry goes only when
                    ' its own constructor ends.
                    Try
                        ' New T() runs on the reading thread, and WPF requires an STA thread to
                        ' create a Window, so a first read from a worker thread fails in the
                        ' constructor. The Return inside Try still lets Finally run before the new
                        ' window reaches the caller.
                        Return New T()
                    Finally
                        ' Runs whether the constructor returned or threw. Without it, a failing
                        ' constructor would leave its type in the table, and every later read of
                        ' that property on this thread would hit the re-entry error instead of
                        ' retrying the construction.
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                End If

                ' Reached only with a non-Nothing instance, which is returned as is; no check is
                ' made that the window is still open or has ever been shown.
                Return Instance
            End Function

            ''' <summary>
            ''' Takes the field ByRef, so assigning Nothing clears the caller's field itself rather
            ''' than a local copy. It calls neither Close nor any dispose method on the window;
            ''' dropping the reference is its whole effect.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub

            ''' <summary>
            ''' Public parameterless constructor. Beyond calling Object's constructor it sets
            ''' nothing, so every window field of a new MyWindows starts as Nothing.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                ' Object.Equals gives reference equality, so two MyWindows objects are equal only
                ' if they are the same instance; the override exists only to attach
                ' EditorBrowsable Never.
                Return MyBase.Equals(o)
            End Function

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                ' Paired with Equals above, so equal references give equal hash codes; like
                ' Equals, it just defers to Object.
                Return MyBase.GetHashCode
            End Function

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Overloads Function [GetType]() As Global.System.Type
                ' Overloads hides Object.GetType for calls made through a MyWindows reference and
                ' returns GetType(MyWindows). Because the class is NotInheritable, that is also
                ' the object's runtime type. A call through an Object reference reaches
                ' Object.GetType instead, since that method is not overridable.
                Return GetType(MyWindows)
            End Function

            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                ' Object.ToString returns the type's full name, so this gives the same text as
                ' before, just hidden from IntelliSense.
                Return MyBase.ToString
            End Function
        End Class

    End Module
End Namespace

#End If
