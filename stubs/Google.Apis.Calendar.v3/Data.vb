' Stand-in for Google.Apis.Calendar.v3.Data: the JSON resources of the Calendar v3 REST API that the
' app reads and writes (an events list, an event, its start/end, its reminders and its extended properties).
Imports System.Globalization
Imports Google.Apis.Requests
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Google.Apis.Calendar.v3.Data

    ''' <summary>One page of an events list.</summary>
    Public Class Events
        Implements IDirectResponseSchema

        <JsonProperty("items")>
        Public Overridable Property Items As IList(Of [Event])

        ''' <summary>The token that asks for the next page; Nothing on the last page.</summary>
        <JsonProperty("nextPageToken")>
        Public Overridable Property NextPageToken As String

        <JsonProperty("etag")>
        Public Overridable Property ETag As String Implements IDirectResponseSchema.ETag
    End Class

    ''' <summary>
    ''' An event. Fields the app does not name are kept in Sayer and written back unchanged, because
    ''' update replaces the whole event on Google.
    ''' </summary>
    Public Class [Event]
        Implements IDirectResponseSchema

        <JsonProperty("id")>
        Public Overridable Property Id As String

        <JsonProperty("summary")>
        Public Overridable Property Summary As String

        <JsonProperty("location")>
        Public Overridable Property Location As String

        <JsonProperty("description")>
        Public Overridable Property Description As String

        <JsonProperty("start")>
        Public Overridable Property Start As EventDateTime

        ''' <summary>The end, exclusive (an all-day event ends on the next day's date).</summary>
        <JsonProperty("end")>
        Public Overridable Property [End] As EventDateTime

        <JsonProperty("extendedProperties")>
        Public Overridable Property ExtendedProperties As ExtendedPropertiesData

        <JsonProperty("reminders")>
        Public Overridable Property Reminders As RemindersData

        <JsonProperty("etag")>
        Public Overridable Property ETag As String Implements IDirectResponseSchema.ETag

        <JsonExtensionData>
        Public Overridable Property Sayer As IDictionary(Of String, JToken)

        ''' <summary>Properties kept on the event: Private only for this copy of it, Shared for all.</summary>
        Public Class ExtendedPropertiesData
            <JsonProperty("private")>
            Public Overridable Property [Private] As IDictionary(Of String, String)

            <JsonProperty("shared")>
            Public Overridable Property [Shared] As IDictionary(Of String, String)
        End Class

        ''' <summary>The event's reminders: the calendar's default ones, or Overrides in their place.</summary>
        Public Class RemindersData
            <JsonProperty("useDefault")>
            Public Overridable Property UseDefault As Boolean?

            <JsonProperty("overrides")>
            Public Overridable Property [Overrides] As IList(Of EventReminder)
        End Class
    End Class

    ''' <summary>One reminder: Method "popup" or "email", Minutes before the event's start.</summary>
    Public Class EventReminder
        <JsonProperty("method")>
        Public Overridable Property Method As String

        <JsonProperty("minutes")>
        Public Overridable Property Minutes As Integer?
    End Class

    ''' <summary>
    ''' An event's start or end: Date ("yyyy-mm-dd") for an all-day event, otherwise the RFC 3339
    ''' dateTime, read through DateTime as local time.
    ''' </summary>
    Public Class EventDateTime

        <JsonProperty("date")>
        Public Overridable Property [Date] As String

        <JsonProperty("dateTime")>
        Public Overridable Property DateTimeRaw As String

        <JsonIgnore>
        Public Overridable Property DateTime As System.DateTime?
            Get
                If DateTimeRaw Is Nothing Then Return Nothing
                Return System.DateTime.Parse(DateTimeRaw, CultureInfo.InvariantCulture, DateTimeStyles.None)
            End Get
            Set(value As System.DateTime?)
                DateTimeRaw = Google.Apis.Util.Utilities.GetStringFromDateTime(value)
            End Set
        End Property

        <JsonExtensionData>
        Public Overridable Property Sayer As IDictionary(Of String, JToken)
    End Class
End Namespace
