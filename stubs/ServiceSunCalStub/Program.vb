' ServiceSunCalStub console entry: starts the local stand-in of the SMS web service (ServiceMahally)
' on http://localhost:<port>/ with one account that has no credit, and runs until Enter is pressed.
' Usage: ServiceSunCalStub.exe [port [user [password]]]   (defaults: 8731 demo demo)
Module Program
    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8731)
        Dim namKarbar As String = If(args.Length > 1, args(1), "demo")
        Dim ramz As String = If(args.Length > 2, args(2), "demo")

        Using service As New ServiceMahally(port)
            service.AfzoodanHesab(namKarbar, ramz, namKarbar & "@localhost")
            service.Log = Console.Out
            service.Start()
            Console.WriteLine("ServiceSunCalStub listening at {0}", service.Url)
            Console.WriteLine("Account '{0}' / '{1}' (no credit: sends answer -32). Press Enter to stop.", namKarbar, ramz)
            ' With no console input (started in the background) it runs until killed.
            If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub
End Module
