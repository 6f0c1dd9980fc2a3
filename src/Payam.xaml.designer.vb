<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public Class Payam
    Inherits System.Windows.Window
    Implements System.Windows.Markup.IComponentConnector
    
    '''<summary>
    '''Payam Name Field
    '''</summary>
    Friend WithEvents Payam As SunCalendar.Payam
    
    '''<summary>
    '''OnClick2_BeginStoryboard Name Field
    '''</summary>
    Friend WithEvents OnClick2_BeginStoryboard As System.Windows.Media.Animation.BeginStoryboard
    
    '''<summary>
    '''OnLoaded1_BeginStoryboard Name Field
    '''</summary>
    Friend WithEvents OnLoaded1_BeginStoryboard As System.Windows.Media.Animation.BeginStoryboard
    
    '''<summary>
    '''LayoutRoot Name Field
    '''</summary>
    Friend WithEvents LayoutRoot As System.Windows.Controls.Grid
    
    '''<summary>
    '''VisualStateGroup Name Field
    '''</summary>
    Friend WithEvents VisualStateGroup As System.Windows.VisualStateGroup
    
    '''<summary>
    '''None Name Field
    '''</summary>
    Friend WithEvents None As System.Windows.VisualState
    
    '''<summary>
    '''Khabar Name Field
    '''</summary>
    Friend WithEvents Khabar As System.Windows.VisualState
    
    '''<summary>
    '''Border Name Field
    '''</summary>
    Friend WithEvents Border As System.Windows.Shapes.Rectangle
    
    '''<summary>
    '''txtbOnvan Name Field
    '''</summary>
    Friend WithEvents txtbOnvan As System.Windows.Controls.TextBlock
    
    '''<summary>
    '''txtbMatn Name Field
    '''</summary>
    Friend WithEvents txtbMatn As System.Windows.Controls.TextBlock
    
    '''<summary>
    '''txtbKojaVaSaat Name Field
    '''</summary>
    Friend WithEvents txtbKojaVaSaat As System.Windows.Controls.TextBlock
    
    '''<summary>
    '''txtbKodam Name Field
    '''</summary>
    Friend WithEvents txtbKodam As System.Windows.Controls.TextBlock
    
    '''<summary>
    '''btnGhably Name Field
    '''</summary>
    Friend WithEvents btnGhably As System.Windows.Controls.Button
    
    '''<summary>
    '''btnBaady Name Field
    '''</summary>
    Friend WithEvents btnBaady As System.Windows.Controls.Button
    
    '''<summary>
    '''btnMoallagh Name Field
    '''</summary>
    Friend WithEvents btnMoallagh As System.Windows.Controls.Button
    
    '''<summary>
    '''btnHazf Name Field
    '''</summary>
    Friend WithEvents btnHazf As System.Windows.Controls.Button
    
    '''<summary>
    '''btnBastan Name Field
    '''</summary>
    Friend WithEvents btnBastan As System.Windows.Controls.Button
    
    '''<summary>
    '''myMedia Name Field
    '''</summary>
    Friend WithEvents myMedia As System.Windows.Controls.MediaElement
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/SunCalendar;component/payam/payam.xaml", System.UriKind.Relative)
        
        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.Payam = CType(target,SunCalendar.Payam)
            Return
        End If
        If (connectionId = 2) Then
            Me.OnClick2_BeginStoryboard = CType(target,System.Windows.Media.Animation.BeginStoryboard)
            Return
        End If
        If (connectionId = 3) Then
            Me.OnLoaded1_BeginStoryboard = CType(target,System.Windows.Media.Animation.BeginStoryboard)
            Return
        End If
        If (connectionId = 4) Then
            Me.LayoutRoot = CType(target,System.Windows.Controls.Grid)
            Return
        End If
        If (connectionId = 5) Then
            Me.VisualStateGroup = CType(target,System.Windows.VisualStateGroup)
            Return
        End If
        If (connectionId = 6) Then
            Me.None = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 7) Then
            Me.Khabar = CType(target,System.Windows.VisualState)
            Return
        End If
        If (connectionId = 8) Then
            Me.Border = CType(target,System.Windows.Shapes.Rectangle)
            Return
        End If
        If (connectionId = 9) Then
            Me.txtbOnvan = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 10) Then
            Me.txtbMatn = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 11) Then
            Me.txtbKojaVaSaat = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 12) Then
            Me.txtbKodam = CType(target,System.Windows.Controls.TextBlock)
            Return
        End If
        If (connectionId = 13) Then
            Me.btnGhably = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 14) Then
            Me.btnBaady = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 15) Then
            Me.btnMoallagh = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 16) Then
            Me.btnHazf = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 17) Then
            Me.btnBastan = CType(target,System.Windows.Controls.Button)
            Return
        End If
        If (connectionId = 18) Then
            Me.myMedia = CType(target,System.Windows.Controls.MediaElement)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
