Imports System.Net
Imports System.Net.Sockets
Imports SunCalendar.ServiceSunCal
Imports ServiceSunCalStub
Imports Xunit
Imports Kod = SunCalendar.TavabeSMS.BargashtiTavabeSMS

''' <summary>
''' The SOAP proxy WebServiceSunCalendar against the local stand-in (stubs/ServiceSunCalStub), hosted
''' in-process on a free localhost port with one account "ali" / "ramz" that starts with no credit.
''' </summary>
Public Class ServiceSunCalTests
    Implements IDisposable

    ''' <summary>
    ''' A new local SMS service and proxy are built for each test, so credit, sent messages and
    ''' password changes never carry over between tests.
    ''' </summary>
    Private ReadOnly service As ServiceMahally
    Private ReadOnly proxy As New WebServiceSunCalendar

    Public Sub New()
        ' Binding to port 0 lets the system pick a free loopback port; the listener is stopped at
        ' once so ServiceMahally can take that port.
        Dim azad As New TcpListener(IPAddress.Loopback, 0)
        azad.Start()
        Dim port As Integer = CType(azad.LocalEndpoint, IPEndPoint).Port
        azad.Stop()
        service = New ServiceMahally(port)
        service.AfzoodanHesab("ali", "ramz", "ali@example.com")
        service.Start()
        ' Pointing the proxy at the service's Url sends every SOAP call in these tests to this
        ' in-process host.
        proxy.Url = service.Url
    End Sub

    ''' <summary>
    ''' The proxy is disposed before the service that answers it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        proxy.Dispose()
        service.Dispose()
    End Sub

    <Fact>
    Public Sub SendNow_SingleAndGroup_ThenDeliveryStatus()
        ' The credit of 100 lets sends succeed; the test that checks the no-credit code skips this
        ' step.
        service.AfzoodanEtebar("ali", 100)

        ' A single send returns its Yekta, and a group send returns one Yekta per message, in
        ' recipient order.
        Dim yekta As Long = CLng(proxy.ErsalSMSTaki("ali", "ramz", "سلام", "09121234567", False))
        Dim yektaha() As Long = proxy.ErsalSMSGoroohy("ali", "ramz", {"hi", "hi"}, {"09121234567", "09351234567"}, False)

        Assert.True(yekta > 0)
        Assert.Equal(2, yektaha.Length)
        Assert.All(yektaha, Sub(y) Assert.True(y > 0))
        ' 1 delivered to the phone; -1 unknown for a Yekta never issued.
        Assert.Equal({1, 1, 1, -1}, proxy.NatijehSMS("ali", "ramz", {yekta, yektaha(0), yektaha(1), 99999}))
    End Sub

    <Fact>
    Public Sub Send_WithoutCredit_AnswersNoCredit()
        ' With no credit, every send variant answers Kod.Pool, and the group send returns that
        ' code as its only element.
        Assert.Equal(CLng(Kod.Pool), CLng(proxy.ErsalSMSTaki("ali", "ramz", "hi", "09121234567", False)))
        Assert.Equal({CLng(Kod.Pool)}, proxy.ErsalSMSGoroohy("ali", "ramz", {"hi"}, {"09121234567"}, False))
        Assert.Equal(CLng(Kod.Pool), CLng(proxy.ErsalSMSTakiZamanDar("ali", "ramz", "hi", "09121234567", Now.AddDays(1))))
    End Sub

    <Fact>
    Public Sub WrongPassword_IsRefusedEverywhere()
        service.AfzoodanEtebar("ali", 100)

        ' A wrong password gives Kod.Login for each code-returning call, one element per Yekta for
        ' NatijehSMS, and Nothing for account info.
        Assert.Equal(CLng(Kod.Login), CLng(proxy.ErsalSMSTaki("ali", "ghalat", "hi", "09121234567", False)))
        Assert.Equal({CInt(Kod.Login)}, proxy.NatijehSMS("ali", "ghalat", {1L}))
        Assert.Equal(CLng(Kod.Login), CLng(proxy.TavizRamzOboor("ali", "ghalat", "jadid")))
        Assert.Null(proxy.GerftanEtelaatKarbar("ali", "ghalat"))
    End Sub

    <Fact>
    Public Sub ScheduledSend_StatusThenDelete()
        service.AfzoodanEtebar("ali", 100)

        Dim fardaYekta As Integer = CInt(proxy.ErsalSMSTakiZamanDar("ali", "ramz", "hi", "09121234567", Now.AddDays(1)))
        ' The second group time is a minute in the past, so that message goes out at once and
        ' reports status 3. The next-day one reports 2.
        Dim goroohy() As Integer = proxy.ErsalSMSGoroohyZamanDar("ali", "ramz", {"a", "b"}, {"09121234567", "09351234567"}, {Now.AddDays(2), Now.AddMinutes(-1)})

        Assert.True(fardaYekta > 0)
        Assert.All(goroohy, Sub(y) Assert.True(y > 0))
        ' 2 waiting for its time, 3 sent.
        Assert.Equal("2", proxy.NatijehSMSZamanDar("ali", "ramz", fardaYekta))
        Assert.Equal("3", proxy.NatijehSMSZamanDar("ali", "ramz", goroohy(1)))

        ' Once deleted, the Yekta is unknown to both the status and the delete call, so a second
        ' delete answers ShomarehYektaVojoodNadarad.
        Assert.Equal(CLng(Kod.BaMovafaghyatAnjamShod), CLng(proxy.HazfSMS("ali", "ramz", CStr(fardaYekta))))
        Assert.Equal(CLng(Kod.ShomarehYektaVojoodNadarad), CLng(proxy.NatijehSMSZamanDar("ali", "ramz", fardaYekta)))
        Assert.Equal(CLng(Kod.ShomarehYektaVojoodNadarad), CLng(proxy.HazfSMS("ali", "ramz", CStr(fardaYekta))))
    End Sub

    <Fact>
    Public Sub AccountInfo_AndPasswordChange()
        ' One Latin message is sent, so the remaining credit is 50 less one QymatLatin, and
        ' TedadErsaly comes back as the text "1".
        service.AfzoodanEtebar("ali", 50)
        proxy.ErsalSMSTaki("ali", "ramz", "hi", "09121234567", False)

        Dim karbar As UserItem = proxy.GerftanEtelaatKarbar("ali", "ramz")
        Assert.Equal("ali", karbar.NamKarbar)
        Assert.Equal(50 - karbar.QymatLatin, karbar.Etebar)
        Assert.Equal("1", karbar.TedadErsaly)
        Assert.True(karbar.TarikhPayan > Date.Today)

        Assert.Equal(CLng(Kod.BaMovafaghyatAnjamShod), CLng(proxy.TavizRamzOboor("ali", "ramz", "jadid")))
        ' After the change, the old password no longer opens the account and the new one does.
        Assert.Null(proxy.GerftanEtelaatKarbar("ali", "ramz"))
        Assert.NotNull(proxy.GerftanEtelaatKarbar("ali", "jadid"))
    End Sub

    <Fact>
    Public Sub PayamFarsi_CountsParts()
        ' For example, 150 Persian letters over 70 per part give 3 parts, 140 give exactly 2, and
        ' 161 Latin letters over 160 per part give 2 with False for non-Persian text.
        Dim tedad As Integer
        ' Persian parts are 70 letters, Latin ones 160 (the default settings).
        Assert.True(SubVaFuncEshteraky.PayamFarsi(New String("س"c, 150), tedad))
        Assert.Equal(3, tedad)
        Assert.True(SubVaFuncEshteraky.PayamFarsi(New String("س"c, 140), tedad))
        Assert.Equal(2, tedad)
        Assert.False(SubVaFuncEshteraky.PayamFarsi(New String("a"c, 161), tedad))
        Assert.Equal(2, tedad)
    End Sub
End Class
