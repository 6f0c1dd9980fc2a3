' Stand-in for Google.Apis.Calendar.v3: the Events resource of the Calendar v3 REST API, with the
' list, get, update, insert and delete requests the app calls (GET/GET/PUT/POST/DELETE on
' calendars/{calendarId}/events[/{eventId}]).
Imports Google.Apis.Discovery
Imports Google.Apis.Requests
Imports Google.Apis.Services
Imports Google.Apis.Util

Namespace Google.Apis.Calendar.v3

    ''' <summary>
    ''' Unlike the Calendar v3 library, whose Events resource also offers Patch, Instances, Move,
    ''' QuickAdd, Import and Watch, this stub has only the five requests below.
    ''' </summary>
    Public Class EventsResource

        Private ReadOnly service As IClientService

        Public Sub New(ByVal service As IClientService)
            Me.service = service
        End Sub

        ''' <summary>Lists the events of a calendar ("primary" is the signed-in user's own).</summary>
        Public Overridable Function List(ByVal calendarId As String) As ListRequest
            Return New ListRequest(service, calendarId)
        End Function

        ''' <summary>Reads one event.</summary>
        Public Overridable Function [Get](ByVal calendarId As String, ByVal eventId As String) As GetRequest
            Return New GetRequest(service, calendarId, eventId)
        End Function

        ''' <summary>Replaces one event with body (the whole resource, as the API's update does).</summary>
        Public Overridable Function Update(ByVal body As Data.Event, ByVal calendarId As String, ByVal eventId As String) As UpdateRequest
            Return New UpdateRequest(service, body, calendarId, eventId)
        End Function

        ''' <summary>Adds body as a new event; the answer is the event as Google keeps it, with its Id.</summary>
        Public Overridable Function Insert(ByVal body As Data.Event, ByVal calendarId As String) As InsertRequest
            Return New InsertRequest(service, body, calendarId)
        End Function

        ''' <summary>Deletes one event.</summary>
        Public Overridable Function Delete(ByVal calendarId As String, ByVal eventId As String) As DeleteRequest
            Return New DeleteRequest(service, calendarId, eventId)
        End Function

        ''' <summary>Adds a parameter definition the request builder checks its values against.</summary>
        Private Shared Sub AfzoodanParameter(ByVal parameters As IDictionary(Of String, IParameter), ByVal name As String,
                                             ByVal type As String, ByVal required As Boolean)
            parameters.Add(name, New Parameter With {.Name = name, .IsRequired = required, .ParameterType = type,
                                                     .DefaultValue = Nothing, .Pattern = Nothing})
        End Sub

        ''' <summary>GET calendars/{calendarId}/events</summary>
        Public Class ListRequest
            Inherits ClientServiceRequest(Of Data.Events)

            Public Sub New(ByVal service As IClientService, ByVal calendarId As String)
                MyBase.New(service)
                Me.CalendarId = calendarId
                InitParameters()
            End Sub

            ''' <summary>The orders the API accepts for the listed events.</summary>
            Public Enum OrderByEnum
                ''' <summary>By start time; only with SingleEvents = True.</summary>
                <StringValue("startTime")> StartTime
                ''' <summary>By last modification time.</summary>
                <StringValue("updated")> Updated
            End Enum

            <RequestParameter("calendarId", RequestParameterType.Path)>
            Public Overridable Property CalendarId As String

            ''' <summary>Lower bound (exclusive) for an event's end time; sent as RFC 3339.</summary>
            <RequestParameter("timeMin", RequestParameterType.Query)>
            Public Overridable Property TimeMin As System.DateTime?

            ''' <summary>Upper bound (exclusive) for an event's start time; sent as RFC 3339.</summary>
            <RequestParameter("timeMax", RequestParameterType.Query)>
            Public Overridable Property TimeMax As System.DateTime?

            <RequestParameter("showDeleted", RequestParameterType.Query)>
            Public Overridable Property ShowDeleted As Boolean?

            ''' <summary>True expands recurring events into their single instances.</summary>
            <RequestParameter("singleEvents", RequestParameterType.Query)>
            Public Overridable Property SingleEvents As Boolean?

            <RequestParameter("orderBy", RequestParameterType.Query)>
            Public Overridable Property OrderBy As OrderByEnum?

            ''' <summary>Only events whose private extended properties hold these, each "name=value".</summary>
            <RequestParameter("privateExtendedProperty", RequestParameterType.Query)>
            Public Overridable Property PrivateExtendedProperty As Repeatable(Of String)

            ''' <summary>The page to return: the NextPageToken of the page before it.</summary>
            <RequestParameter("pageToken", RequestParameterType.Query)>
            Public Overridable Property PageToken As String

            Public Overrides ReadOnly Property MethodName As String
                Get
                    Return "list"
                End Get
            End Property

            Public Overrides ReadOnly Property HttpMethod As String
                Get
                    Return "GET"
                End Get
            End Property

            Public Overrides ReadOnly Property RestPath As String
                Get
                    Return "calendars/{calendarId}/events"
                End Get
            End Property

            ''' <summary>
            ''' This stub registers only these eight list parameters. The library's ListRequest also
            ''' accepts others, such as maxResults, q and timeZone.
            ''' </summary>
            Protected Overrides Sub InitParameters()
                MyBase.InitParameters()
                AfzoodanParameter(RequestParameters, "calendarId", "path", True)
                AfzoodanParameter(RequestParameters, "timeMin", "query", False)
                AfzoodanParameter(RequestParameters, "timeMax", "query", False)
                AfzoodanParameter(RequestParameters, "showDeleted", "query", False)
                AfzoodanParameter(RequestParameters, "singleEvents", "query", False)
                AfzoodanParameter(RequestParameters, "orderBy", "query", False)
                AfzoodanParameter(RequestParameters, "privateExtendedProperty", "query", False)
                AfzoodanParameter(RequestParameters, "pageToken", "query", False)
            End Sub
        End Class

        ''' <summary>GET calendars/{calendarId}/events/{eventId}</summary>
        Public Class GetRequest
            Inherits ClientServiceRequest(Of Data.Event)

            Public Sub New(ByVal service As IClientService, ByVal calendarId As String, ByVal eventId As String)
                MyBase.New(service)
                Me.CalendarId = calendarId
                Me.EventId = eventId
                InitParameters()
            End Sub

            <RequestParameter("calendarId", RequestParameterType.Path)>
            Public Overridable Property CalendarId As String

            <RequestParameter("eventId", RequestParameterType.Path)>
            Public Overridable Property EventId As String

            Public Overrides ReadOnly Property MethodName As String
                Get
                    Return "get"
                End Get
            End Property

            Public Overrides ReadOnly Property HttpMethod As String
                Get
                    Return "GET"
                End Get
            End Property

            Public Overrides ReadOnly Property RestPath As String
                Get
                    Return "calendars/{calendarId}/events/{eventId}"
                End Get
            End Property

            Protected Overrides Sub InitParameters()
                MyBase.InitParameters()
                AfzoodanParameter(RequestParameters, "calendarId", "path", True)
                AfzoodanParameter(RequestParameters, "eventId", "path", True)
            End Sub
        End Class

        ''' <summary>PUT calendars/{calendarId}/events/{eventId} with the event as the JSON body.</summary>
        Public Class UpdateRequest
            Inherits ClientServiceRequest(Of Data.Event)

            Public Sub New(ByVal service As IClientService, ByVal body As Data.Event, ByVal calendarId As String, ByVal eventId As String)
                MyBase.New(service)
                Me.Body = body
                Me.CalendarId = calendarId
                Me.EventId = eventId
                InitParameters()
            End Sub

            Public Property Body As Data.Event

            <RequestParameter("calendarId", RequestParameterType.Path)>
            Public Overridable Property CalendarId As String

            <RequestParameter("eventId", RequestParameterType.Path)>
            Public Overridable Property EventId As String

            Protected Overrides Function GetBody() As Object
                Return Body
            End Function

            Public Overrides ReadOnly Property MethodName As String
                Get
                    Return "update"
                End Get
            End Property

            Public Overrides ReadOnly Property HttpMethod As String
                Get
                    Return "PUT"
                End Get
            End Property

            Public Overrides ReadOnly Property RestPath As String
                Get
                    Return "calendars/{calendarId}/events/{eventId}"
                End Get
            End Property

            ''' <summary>
            ''' The library's UpdateRequest also takes query parameters such as sendUpdates and
            ''' conferenceDataVersion. This stub registers only the two path parameters.
            ''' </summary>
            Protected Overrides Sub InitParameters()
                MyBase.InitParameters()
                AfzoodanParameter(RequestParameters, "calendarId", "path", True)
                AfzoodanParameter(RequestParameters, "eventId", "path", True)
            End Sub
        End Class

        ''' <summary>POST calendars/{calendarId}/events with the new event as the JSON body.</summary>
        Public Class InsertRequest
            Inherits ClientServiceRequest(Of Data.Event)

            Public Sub New(ByVal service As IClientService, ByVal body As Data.Event, ByVal calendarId As String)
                MyBase.New(service)
                Me.Body = body
                Me.CalendarId = calendarId
                InitParameters()
            End Sub

            Public Property Body As Data.Event

            <RequestParameter("calendarId", RequestParameterType.Path)>
            Public Overridable Property CalendarId As String

            Protected Overrides Function GetBody() As Object
                Return Body
            End Function

            Public Overrides ReadOnly Property MethodName As String
                Get
                    Return "insert"
                End Get
            End Property

            Public Overrides ReadOnly Property HttpMethod As String
                Get
                    Return "POST"
                End Get
            End Property

            Public Overrides ReadOnly Property RestPath As String
                Get
                    Return "calendars/{calendarId}/events"
                End Get
            End Property

            ''' <summary>
            ''' The library's InsertRequest also takes query parameters such as sendUpdates and
            ''' conferenceDataVersion. This stub registers only calendarId.
            ''' </summary>
            Protected Overrides Sub InitParameters()
                MyBase.InitParameters()
                AfzoodanParameter(RequestParameters, "calendarId", "path", True)
            End Sub
        End Class

        ''' <summary>DELETE calendars/{calendarId}/events/{eventId}; the answer has an empty body.</summary>
        Public Class DeleteRequest
            Inherits ClientServiceRequest(Of String)

            Public Sub New(ByVal service As IClientService, ByVal calendarId As String, ByVal eventId As String)
                MyBase.New(service)
                Me.CalendarId = calendarId
                Me.EventId = eventId
                InitParameters()
            End Sub

            <RequestParameter("calendarId", RequestParameterType.Path)>
            Public Overridable Property CalendarId As String

            <RequestParameter("eventId", RequestParameterType.Path)>
            Public Overridable Property EventId As String

            Public Overrides ReadOnly Property MethodName As String
                Get
                    Return "delete"
                End Get
            End Property

            Public Overrides ReadOnly Property HttpMethod As String
                Get
                    Return "DELETE"
                End Get
            End Property

            Public Overrides ReadOnly Property RestPath As String
                Get
                    Return "calendars/{calendarId}/events/{eventId}"
                End Get
            End Property

            ''' <summary>
            ''' The library's DeleteRequest also takes a sendUpdates query parameter. This stub
            ''' registers only the two path parameters.
            ''' </summary>
            Protected Overrides Sub InitParameters()
                MyBase.InitParameters()
                AfzoodanParameter(RequestParameters, "calendarId", "path", True)
                AfzoodanParameter(RequestParameters, "eventId", "path", True)
            End Sub
        End Class
    End Class
End Namespace
