' Stand-in for Google.Apis.Calendar.v3: the Calendar v3 service on the Google.Apis base classes,
' with only the members the app calls (the scope and the Events resource).
Imports Google.Apis.Services

Namespace Google.Apis.Calendar.v3

    ''' <summary>
    ''' The Google Calendar API v3 at https://www.googleapis.com/calendar/v3/. The initializer carries
    ''' the credential (an OAuth UserCredential) and the application name.
    ''' </summary>
    Public Class CalendarService
        Inherits BaseClientService

        Public Sub New(ByVal initializer As BaseClientService.Initializer)
            MyBase.New(initializer)
            _Events = New EventsResource(Me)
        End Sub

        ''' <summary>The OAuth 2.0 scopes the app asks for.</summary>
        Public Class Scope
            ''' <summary>See, edit, share and delete all the calendars the user can reach.</summary>
            Public Shared ReadOnly Calendar As String = "https://www.googleapis.com/auth/calendar"
        End Class

        Public ReadOnly Property Events As EventsResource

        Public Overrides ReadOnly Property Name As String
            Get
                Return "calendar"
            End Get
        End Property

        Public Overrides ReadOnly Property BaseUri As String
            Get
                Return If(BaseUriOverride, "https://www.googleapis.com/calendar/v3/")
            End Get
        End Property

        Public Overrides ReadOnly Property BasePath As String
            Get
                Return "calendar/v3/"
            End Get
        End Property

        Public Overrides ReadOnly Property Features As IList(Of String)
            Get
                Return New String() {}
            End Get
        End Property
    End Class
End Namespace
