' ServiceSunCalStub: a local stand-in of the SMS and account web service that the app reaches
' through src/ServiceSunCal/WebServiceSunCalendar.vb. It listens with HttpListener on
' http://localhost:<port>/ and answers the 12 SOAP 1.1 operations (namespace "SunCalService") from
' its own in-memory accounts and messages. It sends no SMS and no e-mail.
' Answers follow the codes that TabdilBargashtySMSBeTozih explains: a positive number (a message's
' Yekta, or 100 for "done") on success, a negative code on error (-30 wrong user or password, -32
' no credit, -4 bad input, -18 unknown message, ...).
' Credit is billing: every account starts with none, so a send answers -32. Only AfzoodanEtebar,
' which a test calls in-process, gives credit; nothing reachable over HTTP does.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml

''' <summary>
''' One account of the stand-in.
''' </summary>
Public Class Hesab
    Public ID As Guid = Guid.NewGuid
    Public NamKarbar As String
    Public Ramz As String
    Public Email As String
    Public TarikhShoro As Date = Date.Today
    Public TarikhPayan As Date = Date.Today.AddYears(1)
    ''' <summary>Credit in Toman; each message part costs QymatFarsi or QymatLatin.</summary>
    Public Etebar As Integer = 0
    Public SMSGoroohy As Boolean = True
    Public SMSFlash As Boolean = False
    Public SMSNatijeh As Boolean = True
    Public TedadErsaly As Integer = 0
End Class

''' <summary>
''' One message the stand-in accepted. TarikhErsal is the send time: now for a plain send, the
''' requested time for a scheduled one.
''' </summary>
Public Class Payam
    Public Yekta As Long
    Public NamKarbar As String
    Public Matn As String
    Public Mobile As String
    Public Flash As Boolean
    Public TarikhErsal As Date
End Class

Public Class ServiceMahally
    Implements IDisposable

    Public Const QymatFarsi As Integer = 12
    Public Const QymatLatin As Integer = 8
    Public Const ToolPayamFarsi As Integer = 70
    Public Const ToolPayamLatin As Integer = 160
    ''' <summary>Most numbers one group send may carry; more answers -36.</summary>
    Public Const HadeAksarGoroohy As Integer = 100

    Private Shared ReadOnly nsSoap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly nsSunCal As XNamespace = "SunCalService"

    Private ReadOnly mPort As Integer
    Private ReadOnly listener As New HttpListener
    Private rishteh As Thread
    Private ReadOnly ghofl As New Object
    Private akharinYekta As Long = 0

    Public ReadOnly Hesabha As New Dictionary(Of String, Hesab)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Payamha As New Dictionary(Of Long, Payam)
    ''' <summary>What the real service would have e-mailed (password recovery, feedback, recommendations).</summary>
    Public ReadOnly Emailha As New List(Of String)
    ''' <summary>Where each request is reported in one line; Nothing for silence.</summary>
    Public Property Log As IO.TextWriter

    Public Sub New(ByVal port As Integer)
        mPort = port
        listener.Prefixes.Add("http://localhost:" & port & "/")
    End Sub

    ''' <summary>The address to give the proxy's Url (any path on the port is answered).</summary>
    Public ReadOnly Property Url As String
        Get
            Return "http://localhost:" & mPort & "/ServiceSunCal.asmx"
        End Get
    End Property

    Public Sub AfzoodanHesab(ByVal namKarbar As String, ByVal ramz As String, Optional ByVal email As String = "")
        SyncLock ghofl
            Hesabha(namKarbar) = New Hesab With {.NamKarbar = namKarbar, .Ramz = ramz, .Email = email}
        End SyncLock
    End Sub

    ''' <summary>
    ''' Gives an account credit. Only a test's own in-process call does this.
    ''' </summary>
    Public Sub AfzoodanEtebar(ByVal namKarbar As String, ByVal mablagh As Integer)
        SyncLock ghofl
            Hesabha(namKarbar).Etebar += mablagh
        End SyncLock
    End Sub

    Public Sub Start()
        listener.Start()
        rishteh = New Thread(AddressOf Gooshdadan) With {.IsBackground = True, .Name = "ServiceSunCalStub"}
        rishteh.Start()
    End Sub

    Public Sub [Stop]()
        If listener.IsListening Then listener.Stop()
        listener.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub

    Private Sub Gooshdadan()
        While listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch ex As Exception
                ' Stop() ends GetContext with an exception.
                Exit While
            End Try
            Try
                Pasokh(ctx)
            Catch ex As Exception
                ' A client that went away while being answered.
            End Try
        End While
    End Sub

#Region "SOAP"

    Private Sub Pasokh(ByVal ctx As HttpListenerContext)
        Dim status As Integer = 200
        Dim javab As XElement
        If ctx.Request.HttpMethod <> "POST" Then
            Dim matn As Byte() = Encoding.UTF8.GetBytes("ServiceSunCalStub: local stand-in of the SMS web service. POST SOAP 1.1 requests here." & vbLf)
            ctx.Response.ContentType = "text/plain; charset=utf-8"
            ctx.Response.OutputStream.Write(matn, 0, matn.Length)
            ctx.Response.Close()
            Return
        End If
        Dim amal As String = "?"
        Try
            Dim darkhast As XDocument = XDocument.Load(ctx.Request.InputStream)
            Dim onsor As XElement = darkhast.Root.Element(nsSoap + "Body").Elements.First
            amal = onsor.Name.LocalName
            Dim natijeh As XElement = New XElement(nsSunCal + (amal & "Result"))
            SyncLock ghofl
                If Not Ejra(amal, onsor, natijeh) Then natijeh = Nothing
            End SyncLock
            javab = New XElement(nsSunCal + (amal & "Response"), natijeh)
        Catch ex As Exception
            status = 500
            javab = New XElement(nsSoap + "Fault",
                                 New XElement("faultcode", "soap:Server"),
                                 New XElement("faultstring", ex.Message))
        End Try
        If Log IsNot Nothing Then Log.WriteLine("{0:HH:mm:ss} {1} -> {2}", Now, amal, status)

        Dim envelope As New XElement(nsSoap + "Envelope",
                                     New XAttribute(XNamespace.Xmlns + "soap", nsSoap.NamespaceName),
                                     New XElement(nsSoap + "Body", javab))
        Dim bytes As Byte() = New UTF8Encoding(False).GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" & envelope.ToString(SaveOptions.DisableFormatting))
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = "text/xml; charset=utf-8"
        ctx.Response.ContentLength64 = bytes.Length
        ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        ctx.Response.Close()
    End Sub

    ''' <summary>
    ''' Runs one operation on its request element and writes the answer into natijeh. Returns False
    ''' when the answer is "nothing" (the Result element is then left out).
    ''' </summary>
    Private Function Ejra(ByVal amal As String, ByVal d As XElement, ByVal natijeh As XElement) As Boolean
        Select Case amal
            Case "GerftanEtelaatKarbar"
                Dim h As Hesab = Vorod(Matn(d, "Username"), Matn(d, "Password"))
                If h Is Nothing Then Return False
                natijeh.Add(New XElement(nsSunCal + "ID", h.ID),
                            New XElement(nsSunCal + "NamKarbar", h.NamKarbar),
                            New XElement(nsSunCal + "Ramz", h.Ramz),
                            New XElement(nsSunCal + "Email", h.Email),
                            New XElement(nsSunCal + "TarikhShoro", XmlConvert.ToString(h.TarikhShoro, XmlDateTimeSerializationMode.Local)),
                            New XElement(nsSunCal + "TarikhPayan", XmlConvert.ToString(h.TarikhPayan, XmlDateTimeSerializationMode.Local)),
                            New XElement(nsSunCal + "Etebar", h.Etebar),
                            New XElement(nsSunCal + "QymatFarsi", QymatFarsi),
                            New XElement(nsSunCal + "QymatLatin", QymatLatin),
                            New XElement(nsSunCal + "SMS", True),
                            New XElement(nsSunCal + "SMSGoroohy", h.SMSGoroohy),
                            New XElement(nsSunCal + "SMSFlash", h.SMSFlash),
                            New XElement(nsSunCal + "SMSNatijeh", h.SMSNatijeh),
                            New XElement(nsSunCal + "SMSWap", False),
                            New XElement(nsSunCal + "SunUpdate", True),
                            New XElement(nsSunCal + "TedadErsaly", h.TedadErsaly))

            Case "ErsalSMSTaki"
                natijeh.Value = CStr(Ersal(Vorod(Matn(d, "NamKarbari"), Matn(d, "Pass")), Matn(d, "Matn"), Matn(d, "Mobile"), Bool(d, "Flash"), Now))

            Case "ErsalSMSTakiZamanDar"
                natijeh.Value = CStr(Ersal(Vorod(Matn(d, "NamKarbari"), Matn(d, "Pass")), Matn(d, "Matn"), Matn(d, "Mobile"), False, Tarikh(Matn(d, "TarikhErsal"))))

            Case "ErsalSMSGoroohy", "ErsalSMSGoroohyZamanDar"
                Dim zamanDar As Boolean = (amal = "ErsalSMSGoroohyZamanDar")
                Dim yektaha As Long() = ErsalGoroohy(Vorod(Matn(d, "NamKarbari"), Matn(d, "Pass")), Araye(d, "Matn"), Araye(d, "Mobile"),
                                                     Not zamanDar AndAlso Bool(d, "Flash"), If(zamanDar, Araye(d, "TarikhErsal"), Nothing))
                For Each y As Long In yektaha
                    natijeh.Add(New XElement(nsSunCal + If(zamanDar, "int", "long"), y))
                Next

            Case "NatijehSMS"
                Dim h As Hesab = Vorod(Matn(d, "NamKarbari"), Matn(d, "Pass"))
                For Each y As String In Araye(d, "Yektaha")
                    Dim vazeyat As Integer
                    Dim p As Payam = Nothing
                    If h Is Nothing Then
                        vazeyat = -30
                    ElseIf Not h.SMSNatijeh Then
                        vazeyat = -34
                    ElseIf Payamha.TryGetValue(CLng(y), p) AndAlso p.NamKarbar = h.NamKarbar Then
                        ' 0 still in the send queue, 1 delivered to the phone.
                        vazeyat = If(p.TarikhErsal > Now, 0, 1)
                    Else
                        ' -1 unknown status.
                        vazeyat = -1
                    End If
                    natijeh.Add(New XElement(nsSunCal + "int", vazeyat))
                Next

            Case "NatijehSMSZamanDar"
                Dim h As Hesab = Vorod(Matn(d, "NamKarbari"), Matn(d, "Pass"))
                Dim p As Payam = Nothing
                If h Is Nothing Then
                    natijeh.Value = "-30"
                ElseIf Payamha.TryGetValue(CLng(Matn(d, "Yekta")), p) AndAlso p.NamKarbar = h.NamKarbar Then
                    ' 2 waiting for its time, 3 sent.
                    natijeh.Value = If(p.TarikhErsal > Now, "2", "3")
                Else
                    natijeh.Value = "-18"
                End If

            Case "HazfSMS"
                Dim h As Hesab = Vorod(Matn(d, "NamKarbari"), Matn(d, "Pass"))
                Dim p As Payam = Nothing
                Dim yekta As Long
                If h Is Nothing Then
                    natijeh.Value = "-30"
                ElseIf Long.TryParse(Matn(d, "ShomarehYekta"), yekta) AndAlso Payamha.TryGetValue(yekta, p) AndAlso p.NamKarbar = h.NamKarbar Then
                    Payamha.Remove(yekta)
                    natijeh.Value = "100"
                Else
                    natijeh.Value = "-18"
                End If

            Case "TavizRamzOboor"
                Dim h As Hesab = Vorod(Matn(d, "NamKarbari"), Matn(d, "Pass"))
                If h Is Nothing Then
                    natijeh.Value = "-30"
                ElseIf String.IsNullOrEmpty(Matn(d, "NewPass")) Then
                    natijeh.Value = "-4"
                Else
                    h.Ramz = Matn(d, "NewPass")
                    natijeh.Value = "100"
                End If

            Case "BazyabiRamzOboor"
                ' The app sends the e-mail address as the user name too, so either may match.
                Dim nam As String = Matn(d, "NamKarbari"), email As String = Matn(d, "Email")
                Dim h As Hesab = Hesabha.Values.FirstOrDefault(Function(x) Not String.IsNullOrEmpty(x.Email) AndAlso
                                                                   String.Equals(x.Email, email, StringComparison.OrdinalIgnoreCase) AndAlso
                                                                   (String.Equals(x.NamKarbar, nam, StringComparison.OrdinalIgnoreCase) OrElse
                                                                    String.Equals(x.Email, nam, StringComparison.OrdinalIgnoreCase)))
                If h Is Nothing Then
                    natijeh.Value = "-38"
                Else
                    Emailha.Add(h.Email & ": password of " & h.NamKarbar)
                    natijeh.Value = "100"
                End If

            Case "Moaarefi"
                If Not (Matn(d, "EmailDoost") & "").Contains("@") OrElse Not (Matn(d, "EmailKarbar") & "").Contains("@") Then
                    natijeh.Value = "-4"
                Else
                    Emailha.Add(Matn(d, "EmailDoost") & ": recommended by " & Matn(d, "NamKarbar") & " <" & Matn(d, "EmailKarbar") & ">")
                    natijeh.Value = "100"
                End If

            Case "ErsalBazkhord"
                If Not (Matn(d, "EmailKarbar") & "").Contains("@") OrElse String.IsNullOrEmpty(Matn(d, "Matn")) Then
                    natijeh.Value = "-4"
                Else
                    Emailha.Add("feedback from " & Matn(d, "NamKarbar") & " <" & Matn(d, "EmailKarbar") & ">: " & Matn(d, "Onvan"))
                    natijeh.Value = "100"
                End If

            Case Else
                Throw New InvalidOperationException("Unknown operation " & amal)
        End Select
        Return True
    End Function

    Private Shared Function Matn(ByVal d As XElement, ByVal nam As String) As String
        Dim e As XElement = d.Element(nsSunCal + nam)
        Return If(e Is Nothing, Nothing, e.Value)
    End Function

    Private Shared Function Bool(ByVal d As XElement, ByVal nam As String) As Boolean
        Dim e As XElement = d.Element(nsSunCal + nam)
        Return e IsNot Nothing AndAlso XmlConvert.ToBoolean(e.Value)
    End Function

    ''' <summary>The items of an array parameter as text; Nothing when the parameter was left out.</summary>
    Private Shared Function Araye(ByVal d As XElement, ByVal nam As String) As String()
        Dim e As XElement = d.Element(nsSunCal + nam)
        If e Is Nothing Then Return Nothing
        Return e.Elements.Select(Function(x) x.Value).ToArray
    End Function

    ''' <summary>An xs:dateTime as local time; one without an offset is taken as local already.</summary>
    Private Shared Function Tarikh(ByVal s As String) As Date
        Dim t As Date = XmlConvert.ToDateTime(s, XmlDateTimeSerializationMode.RoundtripKind)
        Return If(t.Kind = DateTimeKind.Unspecified, t, t.ToLocalTime)
    End Function

#End Region

#Region "Accounts and messages"

    Private Function Vorod(ByVal namKarbar As String, ByVal ramz As String) As Hesab
        Dim h As Hesab = Nothing
        If namKarbar IsNot Nothing AndAlso Hesabha.TryGetValue(namKarbar, h) AndAlso h.Ramz = ramz Then Return h
        Return Nothing
    End Function

    ''' <summary>Parts times the price of a part; a Persian letter anywhere makes the whole text Persian.</summary>
    Public Shared Function Hazineh(ByVal matn As String) As Integer
        Dim farsi As Boolean = matn.Any(Function(c) c >= ChrW(&H600) AndAlso c <= ChrW(&H6FF))
        Dim tool As Integer = If(farsi, ToolPayamFarsi, ToolPayamLatin)
        Dim tedad As Integer = Math.Max(1, CInt(Math.Ceiling(matn.Length / tool)))
        Return tedad * If(farsi, QymatFarsi, QymatLatin)
    End Function

    ''' <summary>Accepts one message and returns its Yekta, or the negative code that refuses it.</summary>
    Private Function Ersal(ByVal h As Hesab, ByVal matn As String, ByVal mobile As String, ByVal flash As Boolean, ByVal tarikhErsal As Date) As Long
        If h Is Nothing Then Return -30
        If h.TarikhPayan < Date.Today Then Return -31
        If flash AndAlso Not h.SMSFlash Then Return -33
        If String.IsNullOrEmpty(matn) OrElse mobile Is Nothing OrElse Not Regex.IsMatch(mobile, "^09\d{9}$") Then Return -4
        If h.Etebar < Hazineh(matn) Then Return -32

        h.Etebar -= Hazineh(matn)
        h.TedadErsaly += 1
        akharinYekta += 1
        Payamha(akharinYekta) = New Payam With {.Yekta = akharinYekta, .NamKarbar = h.NamKarbar, .Matn = matn,
                                                .Mobile = mobile, .Flash = flash, .TarikhErsal = tarikhErsal}
        Return akharinYekta
    End Function

    ''' <summary>One answer per number: a Yekta or the code that refused that message.</summary>
    Private Function ErsalGoroohy(ByVal h As Hesab, ByVal matnha As String(), ByVal mobileha As String(), ByVal flash As Boolean, ByVal tarikhha As String()) As Long()
        Dim tedad As Integer = If(mobileha Is Nothing, 0, mobileha.Length)
        Dim javab(tedad - 1) As Long
        For i As Integer = 0 To tedad - 1
            If h Is Nothing Then
                javab(i) = -30
            ElseIf Not h.SMSGoroohy Then
                javab(i) = -35
            ElseIf tedad > HadeAksarGoroohy Then
                javab(i) = -36
            ElseIf matnha Is Nothing OrElse matnha.Length <> tedad OrElse (tarikhha IsNot Nothing AndAlso tarikhha.Length <> tedad) Then
                javab(i) = -4
            Else
                javab(i) = Ersal(h, matnha(i), mobileha(i), flash, If(tarikhha Is Nothing, Now, Tarikh(tarikhha(i))))
            End If
        Next
        Return javab
    End Function

#End Region

End Class
