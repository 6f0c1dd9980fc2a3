Imports Google.Apis.Calendar.v3
Imports Google.Apis.Calendar.v3.Data

Public Class TavabeGooCal

    ''' <summary>
    ''' The SByte base keeps every member within -128 to 127.
    ''' </summary>
    Public Enum VazeyatYadaravriGoogle As SByte
        HamahangSaziNashodeh = 127
        PakNashodeh = -127
        ErsalShodeh = 32
    End Enum

    ''' <summary>
    ''' The sync dialog's Google pass over GoogleCalendar\GooCal.xml. Items still to be synced (127)
    ''' are added to the primary calendar and marked sent (32); items deleted here (-127) have their
    ''' events, found by SunCalSyncID, deleted there and are then dropped from the file. The file is
    ''' saved after each item, so a failure, thrown to the caller, keeps what went through.
    ''' </summary>
    Public Shared Sub HamahangSaziGooCal(ByVal service As CalendarService)
        Dim xDoc As XDocument = XDocument.Load(FileManKojast & "\GoogleCalendar\GooCal.xml")
        Dim Items As IEnumerable(Of XElement) = xDoc.Descendants(XName.Get("Item", "http://tempuri.org/GoogleCalendar.xsd"))

        For Each Item In Items.Where(Function(x) x.@Vazeyat = VazeyatYadaravriGoogle.HamahangSaziNashodeh).ToList
            service.Events.Insert(RokhdadGoogle(Item), ImportFromGoogleCalendar.primaryCal).Execute()
            Item.@Vazeyat = VazeyatYadaravriGoogle.ErsalShodeh
            xDoc.Save(FileManKojast & "\GoogleCalendar\GooCal.xml")
        Next

        For Each Item In Items.Where(Function(x) x.@Vazeyat = VazeyatYadaravriGoogle.PakNashodeh).ToList
            Dim Jostojoo As EventsResource.ListRequest = service.Events.List(ImportFromGoogleCalendar.primaryCal)
            Jostojoo.PrivateExtendedProperty = "SunCalSyncID=" & Item.@IDGooCal
            For Each Rokhdad As [Event] In Jostojoo.Execute().Items
                service.Events.Delete(ImportFromGoogleCalendar.primaryCal, Rokhdad.Id).Execute()
            Next
            Item.Remove()
            xDoc.Save(FileManKojast & "\GoogleCalendar\GooCal.xml")
        Next
    End Sub

    ''' <summary>
    ''' The Google event of one GooCal.xml item, keyed by SunCalSyncID = IDGooCal as the import
    ''' reads it. An all-day item goes as dates, ending on the day after its last day (Google's end
    ''' is exclusive); other times carry the local offset, which Google needs when no time zone is
    ''' named. DaghighehZoodtar above 0 becomes a popup that many minutes before the start.
    ''' </summary>
    Private Shared Function RokhdadGoogle(ByVal Item As XElement) As [Event]
        Dim Shoro As Date = CDate(Item.@TarikhYadavari)
        Dim Payan As Date = CDate(Item.@TarikhYadavariPayan)
        Dim Rokhdad As New [Event] With {.Summary = Item.@Onvan, .Description = Item.@Matn, .Location = Item.@Koja,
            .ExtendedProperties = New [Event].ExtendedPropertiesData With {.[Private] = New Dictionary(Of String, String) From {{"SunCalSyncID", Item.@IDGooCal}}}}
        If CBool(Item.@TamamRooz) Then
            Rokhdad.Start = New EventDateTime With {.Date = Shoro.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)}
            Rokhdad.End = New EventDateTime With {.Date = Payan.AddDays(1).ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)}
        Else
            Rokhdad.Start = New EventDateTime With {.DateTime = Date.SpecifyKind(Shoro, DateTimeKind.Local)}
            Rokhdad.End = New EventDateTime With {.DateTime = Date.SpecifyKind(Payan, DateTimeKind.Local)}
        End If
        If CInt(Item.@DaghighehZoodtar) > 0 Then
            Rokhdad.Reminders = New [Event].RemindersData With {.UseDefault = False,
                .Overrides = {New EventReminder With {.Method = "popup", .Minutes = CInt(Item.@DaghighehZoodtar)}}}
        End If
        Return Rokhdad
    End Function
End Class
