Namespace My
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.8.0.0"),  _
 Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
Partial Friend NotInheritable Class MySettings
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
    
    Public Shared ReadOnly Property [Default]() As MySettings
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
    Public Property DaghighehMoallagh() As Byte
        Get
            Return CType(Me("DaghighehMoallagh"),Byte)
        End Get
        Set
            Me("DaghighehMoallagh") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>MeliMazhabiJahany</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "</ArrayOfString>")>  _
    Public Property RokhdadhyEntekhaby() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("RokhdadhyEntekhaby"),Global.System.Collections.Specialized.StringCollection)
        End Get
        Set
            Me("RokhdadhyEntekhaby") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property AdjustHijriDate() As Integer
        Get
            Return CType(Me("AdjustHijriDate"),Integer)
        End Get
        Set
            Me("AdjustHijriDate") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF3366FF")>  _
    Public Property RangZaminehYadavari() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangZaminehYadavari"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangZaminehYadavari") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>  _
    Public Property RangNevshtehYadavari() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangNevshtehYadavari"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangNevshtehYadavari") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF666666")>  _
    Public Property RangBusyYadavari() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangBusyYadavari"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangBusyYadavari") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF5133AB")>  _
    Public Property RangZaminehRokhdadShamsi() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangZaminehRokhdadShamsi"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangZaminehRokhdadShamsi") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>  _
    Public Property RangNevshtehRokhdadShamsi() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangNevshtehRokhdadShamsi"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangNevshtehRokhdadShamsi") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF009900")>  _
    Public Property RangZaminehRokhdadGhamary() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangZaminehRokhdadGhamary"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangZaminehRokhdadGhamary") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>  _
    Public Property RangNevshtehRokhdadGhamary() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangNevshtehRokhdadGhamary"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangNevshtehRokhdadGhamary") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFFF9900")>  _
    Public Property RangZaminehRokhdadMiladi() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangZaminehRokhdadMiladi"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangZaminehRokhdadMiladi") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>  _
    Public Property RangNevshtehRokhdadMiladi() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangNevshtehRokhdadMiladi"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangNevshtehRokhdadMiladi") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
    Public Property SanyehHayCharkhshMonasebatHa() As Integer
        Get
            Return CType(Me("SanyehHayCharkhshMonasebatHa"),Integer)
        End Get
        Set
            Me("SanyehHayCharkhshMonasebatHa") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
    Public Property SaneyehKhoroojAzPanjrehAbyat() As Integer
        Get
            Return CType(Me("SaneyehKhoroojAzPanjrehAbyat"),Integer)
        End Get
        Set
            Me("SaneyehKhoroojAzPanjrehAbyat") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ShomareshMakoosFaal() As Boolean
        Get
            Return CType(Me("ShomareshMakoosFaal"),Boolean)
        End Get
        Set
            Me("ShomareshMakoosFaal") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Property TarikhMiladiPayanShoamreshMakoos() As Date
        Get
            Return CType(Me("TarikhMiladiPayanShoamreshMakoos"),Date)
        End Get
        Set
            Me("TarikhMiladiPayanShoamreshMakoos") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>Hafez</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>khanehDary</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>Aya</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>Farokhzad</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>Ghesaar</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>Sepehri</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "</ArrayOfString>")>  _
    Public Property KetabHayEntekhaby() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("KetabHayEntekhaby"),Global.System.Collections.Specialized.StringCollection)
        End Get
        Set
            Me("KetabHayEntekhaby") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
    Public Property RoozTatylDarHafteh() As Byte
        Get
            Return CType(Me("RoozTatylDarHafteh"),Byte)
        End Get
        Set
            Me("RoozTatylDarHafteh") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>1/1</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>2/1</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>3/1</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>4/1</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>12/1</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>13/1</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>14/3</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>15/3</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>22/11</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>29/12</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "</ArrayOfString>")>  _
    Public Property TarikhTatyliShamsi() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("TarikhTatyliShamsi"),Global.System.Collections.Specialized.StringCollection)
        End Get
        Set
            Me("TarikhTatyliShamsi") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("<?xml version=""1.0"" encoding=""utf-16""?>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "<ArrayOfString xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"">" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>3/6</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>13/7</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>27/7</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>15/8</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>21/9</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>1/10</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>2/10</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>25/10</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>10/12</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>18/12</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>9/1</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>10/1</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>20/2</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>28/2</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>29/2</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>4/3</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "  <string>17/3</string>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
        "</ArrayOfString>")>  _
    Public Property TarikhTatyliHijri() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("TarikhTatyliHijri"),Global.System.Collections.Specialized.StringCollection)
        End Get
        Set
            Me("TarikhTatyliHijri") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Property TarikhTatyliMiladi() As Global.System.Collections.Specialized.StringCollection
        Get
            Return CType(Me("TarikhTatyliMiladi"),Global.System.Collections.Specialized.StringCollection)
        End Get
        Set
            Me("TarikhTatyliMiladi") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property NiazBeHamgamSazi() As Boolean
        Get
            Return CType(Me("NiazBeHamgamSazi"),Boolean)
        End Get
        Set
            Me("NiazBeHamgamSazi") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("هیچ کدام")>  _
    Public Property ShahrEntekhaby() As String
        Get
            Return CType(Me("ShahrEntekhaby"),String)
        End Get
        Set
            Me("ShahrEntekhaby") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property ArzGoghrafyaeiShahrEntekhaby() As Double
        Get
            Return CType(Me("ArzGoghrafyaeiShahrEntekhaby"),Double)
        End Get
        Set
            Me("ArzGoghrafyaeiShahrEntekhaby") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property ToolGoghrafyaeiShahrEntekhaby() As Double
        Get
            Return CType(Me("ToolGoghrafyaeiShahrEntekhaby"),Double)
        End Get
        Set
            Me("ToolGoghrafyaeiShahrEntekhaby") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property OwghatTabestany() As Boolean
        Get
            Return CType(Me("OwghatTabestany"),Boolean)
        End Get
        Set
            Me("OwghatTabestany") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property Azan() As String
        Get
            Return CType(Me("Azan"),String)
        End Get
        Set
            Me("Azan") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Property OwghatShareeBaady() As Date
        Get
            Return CType(Me("OwghatShareeBaady"),Date)
        End Get
        Set
            Me("OwghatShareeBaady") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property KodamOwghatSharee() As Byte
        Get
            Return CType(Me("KodamOwghatSharee"),Byte)
        End Get
        Set
            Me("KodamOwghatSharee") = value
        End Set
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
     Global.System.Configuration.DefaultSettingValueAttribute("http://calendarsvc.example/Service/ServiceSunCal.asmx")>  _
    Public ReadOnly Property SunCalendar_ServiceSunCal_Web_x0020_Service_x0020_SunCalendar() As String
        Get
            Return CType(Me("SunCalendar_ServiceSunCal_Web_x0020_Service_x0020_SunCalendar"),String)
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property NamKarbariSMS() As String
        Get
            Return CType(Me("NamKarbariSMS"),String)
        End Get
        Set
            Me("NamKarbariSMS") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property RamzSMS() As String
        Get
            Return CType(Me("RamzSMS"),String)
        End Get
        Set
            Me("RamzSMS") = value
        End Set
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("70")>  _
    Public ReadOnly Property ToolPayamFarsi() As Integer
        Get
            Return CType(Me("ToolPayamFarsi"),Integer)
        End Get
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("160")>  _
    Public ReadOnly Property ToolPayamLatin() As Integer
        Get
            Return CType(Me("ToolPayamLatin"),Integer)
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property PinMinCal() As Boolean
        Get
            Return CType(Me("PinMinCal"),Boolean)
        End Get
        Set
            Me("PinMinCal") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property NamyehMizKetabHengamRahandazi() As Boolean
        Get
            Return CType(Me("NamyehMizKetabHengamRahandazi"),Boolean)
        End Get
        Set
            Me("NamyehMizKetabHengamRahandazi") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("GirehKaghaz")>  _
    Public Property PostehEntekhaby() As String
        Get
            Return CType(Me("PostehEntekhaby"),String)
        End Get
        Set
            Me("PostehEntekhaby") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property VerAkharinTaghiratDidehShodeh() As String
        Get
            Return CType(Me("VerAkharinTaghiratDidehShodeh"),String)
        End Get
        Set
            Me("VerAkharinTaghiratDidehShodeh") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("TaghvimMahaneh")>  _
    Public Property TaghvimPishFrazKhaneh() As String
        Get
            Return CType(Me("TaghvimPishFrazKhaneh"),String)
        End Get
        Set
            Me("TaghvimPishFrazKhaneh") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property PanjrehPayamOnTop() As Boolean
        Get
            Return CType(Me("PanjrehPayamOnTop"),Boolean)
        End Get
        Set
            Me("PanjrehPayamOnTop") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Alarm.wav")>  _
    Public Property ZangHoshdarPanjrehPayam() As String
        Get
            Return CType(Me("ZangHoshdarPanjrehPayam"),String)
        End Get
        Set
            Me("ZangHoshdarPanjrehPayam") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property TanzimatUpdate() As Boolean
        Get
            Return CType(Me("TanzimatUpdate"),Boolean)
        End Get
        Set
            Me("TanzimatUpdate") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property NamayeshRoozHayPayamDarDarMinCal() As Boolean
        Get
            Return CType(Me("NamayeshRoozHayPayamDarDarMinCal"),Boolean)
        End Get
        Set
            Me("NamayeshRoozHayPayamDarDarMinCal") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFF3F3F3")>  _
    Public Property RangZaminehTaghvim() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangZaminehTaghvim"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangZaminehTaghvim") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF2B2B2B")>  _
    Public Property RangKhathayJodaKonandeh() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangKhathayJodaKonandeh"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangKhathayJodaKonandeh") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFC2C1C5")>  _
    Public Property RangZaminehGheyrJary() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangZaminehGheyrJary"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangZaminehGheyrJary") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF757576")>  _
    Public Property RangZaminehEmrooz() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangZaminehEmrooz"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangZaminehEmrooz") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFE22326")>  _
    Public Property RangTatyl() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangTatyl"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangTatyl") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF008A17")>  _
    Public Property RangOnvanJary() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangOnvanJary"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangOnvanJary") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FFFFFFFF")>  _
    Public Property RangNevshtehEmrooz() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangNevshtehEmrooz"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangNevshtehEmrooz") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("#FF232020")>  _
    Public Property RangNevshtehTaghvim() As Global.System.Windows.Media.Color
        Get
            Return CType(Me("RangNevshtehTaghvim"),Global.System.Windows.Media.Color)
        End Get
        Set
            Me("RangNevshtehTaghvim") = value
        End Set
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("http://calendarsvc.example/SunApp")>  _
    Public ReadOnly Property URLHesabKarbari() As String
        Get
            Return CType(Me("URLHesabKarbari"),String)
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property NamKarbariHesabGoogle() As String
        Get
            Return CType(Me("NamKarbariHesabGoogle"),String)
        End Get
        Set
            Me("NamKarbariHesabGoogle") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property RamzHesabGoogle() As String
        Get
            Return CType(Me("RamzHesabGoogle"),String)
        End Get
        Set
            Me("RamzHesabGoogle") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property NiazBeHamgamSaziGoogleCalendar() As Boolean
        Get
            Return CType(Me("NiazBeHamgamSaziGoogleCalendar"),Boolean)
        End Get
        Set
            Me("NiazBeHamgamSaziGoogleCalendar") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property DaghighehYekbar() As Integer
        Get
            Return CType(Me("DaghighehYekbar"),Integer)
        End Get
        Set
            Me("DaghighehYekbar") = value
        End Set
    End Property
    
    <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("http://www.microsoft.com/en-us/download/details.aspx?id=3556")>  _
    Public ReadOnly Property KB2468871() As String
        Get
            Return CType(Me("KB2468871"),String)
        End Get
    End Property
End Class
End Namespace
