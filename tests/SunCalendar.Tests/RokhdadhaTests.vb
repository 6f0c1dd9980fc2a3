Imports Xunit

''' <summary>
''' Finds a day's events in the shipped pack through Rokhdad, the lookup the event browser and
''' the Wiki popup share. The day is given as its month and day in each calendar kind (Shamsi,
''' Hijri, Gregorian), since turning a date into Hijri runs through Ghamary, which reads
''' My.Settings and so needs WPF.
''' </summary>
Public Class RokhdadhaTests
    Implements IDisposable

    Private ReadOnly PooshehGhabli As String = Environment.CurrentDirectory
    Private ReadOnly PooshehMovaghat As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Public Sub New()
        IO.Directory.CreateDirectory(IO.Path.Combine(PooshehMovaghat, "Rokhdadha"))
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Rokhdadha", "MeliMazhabiJahany.xml"),
                     IO.Path.Combine(PooshehMovaghat, "Rokhdadha", "MeliMazhabiJahany.xml"))
        Environment.CurrentDirectory = PooshehMovaghat
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = PooshehGhabli
        IO.Directory.Delete(PooshehMovaghat, True)
    End Sub

    Private Function Onvanha(ByVal mah() As Integer, ByVal rooz() As Integer) As String()
        Return Rokhdad.RokhdadhayRooz({"MeliMazhabiJahany"}, mah, rooz).Select(Function(r) r.Onvan).ToArray
    End Function

    <Fact>
    Public Sub ShamsiEventIsFoundOnItsShamsiDay()
        ' 1 Farvardin 1403 = 10 Ramadan 1445 = 20 March 2024. The Hijri and Gregorian items of
        ' month 1 day 1 must not match the Shamsi 1/1.
        Assert.Equal({"عید نوروز"}, Onvanha({1, 9, 3}, {1, 10, 20}))
    End Sub

    <Fact>
    Public Sub HijriEventIsFoundOnItsHijriDay()
        ' 10 Dhu al-Hijjah 1445 = 27 Khordad 1403 = 16 June 2024.
        Assert.Equal({"عید سعید قربان"}, Onvanha({3, 12, 6}, {27, 10, 16}))
    End Sub

    <Fact>
    Public Sub GregorianEventIsFoundOnItsGregorianDay()
        ' 10 December 2024 = 20 Azar 1403 = 8 Jumada al-Thani 1446. The Hijri 12/10 (Eid al-Adha)
        ' must not match the Gregorian 12/10.
        Assert.Equal({"روز جهانی حقوق بشر"}, Onvanha({9, 6, 12}, {20, 8, 10}))
    End Sub

    <Fact>
    Public Sub TagOfAFoundEventLeadsToItsText()
        ' The calendars' and the browser's Tag is "pack:ID"; the Wiki popup finds the Item by it.
        Dim mRokhdad As ItemRokhdad = Rokhdad.RokhdadhayRooz({"MeliMazhabiJahany"}, {9, 6, 12}, {20, 8, 10})(0)
        Dim elm As XElement = Rokhdad.YaftanItem(mRokhdad.NamFileXMLRokhdad & ":" & mRokhdad.ID)
        Assert.Equal(mRokhdad.Onvan, elm.@Onvan)
        Assert.False(String.IsNullOrEmpty(elm.@Matn))
        Assert.Null(Rokhdad.YaftanItem("MeliMazhabiJahany:0"))
    End Sub
End Class
