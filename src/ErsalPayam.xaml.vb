' Sends the pending SMS messages stored in an XML file through a web service and writes each
' result back into that file. ErsalPayamHa loads the file and picks the Item elements still in the
' ErsalNashodeh state. It groups them by IDDasteh and sends each group in one call: ErsalSMSTaki
' for a single item, ErsalSMSGoroohy with parallel text and number arrays for more. A successful
' group updates its items and saves the file at once. Any failure saves the file, shows a status
' message and stops; a login failure opens the Login window instead.
Imports System.Windows
Imports SunCalendar.ServiceSunCal
Class ErsalPayam

    ''' <summary>
    ''' Reloaded on every send and set to Nothing after a fully successful run, so each click reads
    ''' the latest file.
    ''' </summary>
    Dim xDoc As XDocument
    ''' <summary>
    ''' One web service client per window, reused for every group and every click.
    ''' </summary>
    Dim SMS As New WebServiceSunCalendar

    Private Sub ErsalPayamHa()

        ' Elements in this file carry the tempuri.org PayamResan.xsd namespace, so the query has
        ' to use the full namespaced name.
        xDoc = XDocument.Load(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")
        ' Items with IDDasteh A, A, B form groups B (1 item) and A (2 items). Ordering by Count
        ' sends B first through the single-message path.
        Dim Dastehha = From Item In xDoc.Descendants("{http://tempuri.org/PayamResan.xsd}Item") _
                    Where Item.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.ErsalNashodeh _
                    Group By IDDasteh = Item.@IDDasteh Into Group _
                    Select Group _
                    Order By Group.Count

        ' Set only by the login branches; read at the NamayeshLogin label, which the success path
        ' also reaches.
        Dim NeedToLogin As Boolean = False

        For Each Dasteh In Dastehha 'Ersaly Goroohy

            ' Parallel arrays: index i holds the text and the mobile number of the same Item.
            Dim AarayehMatn(Dasteh.Count - 1), AarayehMobile(Dasteh.Count - 1) As String
            Dim Shomarandeh As Integer = 0

            'az in halqe baray ersale sms goroohy estefadeh mishavad ke voroodi el akhar , matnha va shomareha ra be arayeh tabdil konad ta betavan ba zedan 1 be shomarandeh matn va shomare mokhatab ra az an joda konad va be server marboot ersal konad
            For Each Item In Dasteh

                AarayehMatn(Shomarandeh) = Item.@Matn
                AarayehMobile(Shomarandeh) = Item.@Mobile
                Shomarandeh += 1

            Next
            Shomarandeh = 0

            ' One item uses the single-send API; two or more use the group API with the arrays.
            If Dasteh.Count = 1 Then 'One Sms in Dastehjam Is

                Dim YektaEgeRetorned As Long = 0
                Try

                    txtbInfo.Text = "در حال ارسال پیام ..."
                    ' Lets pending window messages run so the status text can appear before the
                    ' blocking web call.
                    System.Windows.Forms.Application.DoEvents()
                    YektaEgeRetorned = SMS.ErsalSMSTaki(My.Settings.NamKarbariSMS, My.Settings.RamzSMS, Dasteh.FirstOrDefault.@Matn, Dasteh.FirstOrDefault.@Mobile, Dasteh.FirstOrDefault.@Flash)

                    ' A positive return is the message id. Zero or a negative code is thrown into
                    ' the catch below, which turns that value into text.
                    If YektaEgeRetorned > 0 Then

                        Dasteh.FirstOrDefault.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.VazeyatBarresyNashodeh
                        Dasteh.FirstOrDefault.@Yekta = YektaEgeRetorned
                        Dasteh.FirstOrDefault.@TarikhErsal = Now.ToString("s")
                        ' Saved after each successful group, so later failures do not lose these
                        ' marks.
                        xDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")

                    Else
                        Throw New Exception


                    End If

                Catch WebEx As Net.WebException

                    ' Network failure. The unsent groups keep their ErsalNashodeh state and are
                    ' picked up again on the next click.
                    VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
                    txtbInfo.Text = "عدم وجود ارتباط"
                    xDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")
                    YektaEgeRetorned = Nothing
                    AarayehMatn = Nothing
                    AarayehMobile = Nothing
                    Exit Sub

                Catch ex As Exception

                    VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
                    ' If the web call itself threw, YektaEgeRetorned is still 0 when it reaches
                    ' this line.
                    txtbInfo.Text = TabdilBargashtySMSBeTozih(YektaEgeRetorned)

                    ' Jumps past DialogResult, so this window stays open while Login is shown.
                    If YektaEgeRetorned = TavabeSMS.BargashtiTavabeSMS.Login Then
                        NeedToLogin = True
                        GoTo NamayeshLogin
                    End If


                    If YektaEgeRetorned = TavabeSMS.BargashtiTavabeSMS.Flash Then

                        ' Choosing Yes only clears Flash and saves; the group is resent on the
                        ' next run.
                        If MessageBox.Show("شما قادر به ارسال پیام به صورت فلش نیستید ." & vbCr & "آیا مایلید پیام ها به صورت عادی ارسال شوند ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = System.Windows.MessageBoxResult.Yes Then
                            For Each Item In Dasteh
                                Item.@Flash = False
                            Next
                        End If

                    End If
                    System.Windows.Forms.Application.DoEvents()
                    xDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")
                    YektaEgeRetorned = Nothing
                    AarayehMatn = Nothing
                    AarayehMobile = Nothing
                    Exit Sub
                End Try

            Else    'More Than One Sms in Dastehjam Is

                ' Stays Nothing if the call throws, which lets the catch tell a failed call from a
                ' rejected item.
                Dim AarayehYekta() As Long = Nothing
                Try

                    txtbInfo.Text = "در حال ارسال پیام های گروهی ..."
                    System.Windows.Forms.Application.DoEvents()
                    AarayehYekta = SMS.ErsalSMSGoroohy(My.Settings.NamKarbariSMS, My.Settings.RamzSMS, AarayehMatn, AarayehMobile, Dasteh.FirstOrDefault.@Flash)

                    ' Walks the returned array in the same order the items were copied into the
                    ' input arrays.
                    Dim Shomareh As Integer = 0
                    For Each Item In Dasteh
                        ' Returning {101, -3, 102} marks the first item, throws at the second and
                        ' leaves the third unsent. The save in the catch keeps the first item's
                        ' mark.
                        If AarayehYekta(Shomareh) > 0 Then


                            Item.@Vazeyat = TavabeSMS.VazeyatSMSDarBanameh.VazeyatBarresyNashodeh
                            Item.@Yekta = AarayehYekta(Shomareh)
                            Item.@TarikhErsal = Now.ToString("s")
                            Shomareh += 1

                        Else

                            Throw New Exception

                        End If
                    Next
                    Shomareh = 0


                    ' Reached only when every entry in the returned array was positive.
                    xDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")


                Catch WebEx As Net.WebException

                    VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)
                    txtbInfo.Text = "عدم وجود ارتباط"
                    System.Windows.Forms.Application.DoEvents()
                    xDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")
                    AarayehYekta = Nothing
                    AarayehMatn = Nothing
                    AarayehMobile = Nothing
                    Exit Sub

                Catch ex As Exception

                    VisualStateManager.GoToElementState(LayoutRoot, "Tavajoh", True)

                    ' Nothing means the call itself failed, so the no-connection text is shown.
                    If AarayehYekta IsNot Nothing Then
                        ' The first negative code decides the message. If the array has no
                        ' negative entries (for example only a 0), the unknown-error text at 174
                        ' is used.
                        Dim Result = From a In AarayehYekta Where a < 0

                        If Result.Count > 0 Then

                            txtbInfo.Text = TabdilBargashtySMSBeTozih(Result.ElementAt(0))

                            If Result.ElementAt(0) = TavabeSMS.BargashtiTavabeSMS.Login Then
                                NeedToLogin = True
                                GoTo NamayeshLogin
                            End If

                            If Result.ElementAt(0) = TavabeSMS.BargashtiTavabeSMS.Flash Then

                                If MessageBox.Show("شما قادر به ارسال پیام به صورت فلش نیستید ." & vbCr & "آیا مایلید پیام ها به صورت عادی ارسال شوند ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = System.Windows.MessageBoxResult.Yes Then
                                    For Each Item In Dasteh
                                        Item.@Flash = False
                                    Next
                                End If

                            End If

                            ' This code prompts the user to delete the group's messages instead of
                            ' resending them.
                            If Result.ElementAt(0) = TavabeSMS.BargashtiTavabeSMS.MahdodyatDarErsalYekja Then

                                If MessageBox.Show("تعداد ارسال پیام ها در ارسال گروهی بیش از حد مجاز است" & vbCr & "آیا مایلید پیام ها را پاک کنید ؟", "توجه", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes, MessageBoxOptions.RightAlign Or MessageBoxOptions.RtlReading) = System.Windows.MessageBoxResult.Yes Then

                                    Dasteh.Remove()

                                End If

                            End If

                        Else
                            txtbInfo.Text = "خطای نا مشخص"
                        End If

                        Result = Nothing
                    Else
                        txtbInfo.Text = "عدم وجود ارتباط"
                    End If

                    System.Windows.Forms.Application.DoEvents()
                    ' Saves whatever was changed before the failure: items already marked, or
                    ' Flash cleared.
                    xDoc.Save(FileManKojast & "\Abzar\PayamResan\PayamResan.xml")
                    AarayehYekta = Nothing
                    AarayehMatn = Nothing
                    AarayehMobile = Nothing
                    Exit Sub

                End Try

            End If

        Next


        ' Reached only when every group was sent. Setting DialogResult closes the window when it
        ' was opened with ShowDialog.
        Dastehha = Nothing
        xDoc = Nothing
        Me.DialogResult = True

NamayeshLogin:
        ' False on the success path, so Login opens only after a jump from a login code.
        If NeedToLogin Then

            Dim Login As New Login
            ' Opens the Login window at this window's top-left position.
            Login.Top = Me.Top
            Login.Left = Me.Left
            Login.Owner = Me.Parent
            Login.ShowDialog()

        End If

    End Sub

    Private Sub ErsalPayam_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseLeftButtonDown
        ' Lets the user drag the window by pressing anywhere on it.
        Me.DragMove()
    End Sub

    Private Sub btnErsal_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnErsal.Click

        txtbInfo.Text = "در حال برقراری ارتباط ..."
        ' Shows the busy Farayand state before the blocking send; failures later switch to
        ' Tavajoh.
        VisualStateManager.GoToElementState(LayoutRoot, "Farayand", True)
        System.Windows.Forms.Application.DoEvents()

        ErsalPayamHa()

    End Sub

End Class
