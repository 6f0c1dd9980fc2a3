Imports System.IO
Imports System.IO.Packaging
Imports Xunit

Public Class KetabKhanehTests
    Private Const NamespaceXaml As String = "{http://schemas.microsoft.com/winfx/2006/xaml/presentation}"

    ''' <summary>
    ''' The default of KetabHayEntekhaby, read from the settings' attribute so no settings file is
    ''' touched.
    ''' </summary>
    Private Shared Function KetabHayPishfarz() As List(Of String)
        Dim attr = GetType(Global.SunCalendar.My.MySettings).GetProperty("KetabHayEntekhaby").GetCustomAttributesData() _
            .First(Function(a) a.AttributeType.Name = "DefaultSettingValueAttribute")
        Return (From s In XDocument.Parse(CStr(attr.ConstructorArguments(0).Value)).Descendants("string") Select s.Value).ToList
    End Function

    ''' <summary>
    ''' Every default book is copied to the output, and each of its Items decodes (as the tray does,
    ''' through StringtoMS) to a XamlPackage whose entry part is a Section with text. TextRange.Load
    ''' needs WPF, so the package parts are read directly, the way WPF finds its entry part.
    ''' </summary>
    <Fact>
    Public Sub HarKetabPishfarzBaMatnDarKhoroojiAst()
        Dim ketabha = KetabHayPishfarz()
        Assert.NotEmpty(ketabha)

        For Each NamLatin In ketabha
            Dim masir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "KetabKhaneh", NamLatin & ".xml")
            Assert.True(File.Exists(masir), masir)

            Dim xmlDocKetab As XDocument = XDocument.Load(masir)
            Assert.Equal(NamLatin, xmlDocKetab.Descendants(TavabeKetab.NamespaceKetab & "Info").@NamLatin)
            Assert.False(String.IsNullOrWhiteSpace(TavabeKetab.NamFarsiKetab(xmlDocKetab)), NamLatin)

            Dim matnha = TavabeKetab.MatnHayKetab(xmlDocKetab)
            Assert.NotEmpty(matnha)

            For Each matn In matnha
                Using ms As MemoryStream = SubVaFuncEshteraky.StringtoMS(matn)
                    Using pkg As Package = Package.Open(ms, FileMode.Open, FileAccess.Read)
                        Dim rabeteh = pkg.GetRelationshipsByType("http://schemas.microsoft.com/wpf/2005/10/xaml/entry").First
                        Dim part As PackagePart = pkg.GetPart(rabeteh.TargetUri)
                        Assert.Equal("application/vnd.ms-wpf.xaml+xml", part.ContentType)

                        Dim xaml As XDocument
                        Using s As Stream = part.GetStream()
                            xaml = XDocument.Load(s)
                        End Using
                        Assert.Equal(NamespaceXaml & "Section", xaml.Root.Name.ToString)
                        Dim matnSadeh As String = String.Concat(From r In xaml.Root.Descendants(NamespaceXaml & "Run") Select r.Value)
                        Assert.False(String.IsNullOrWhiteSpace(matnSadeh), NamLatin)
                    End Using
                End Using
            Next
        Next
    End Sub
End Class
