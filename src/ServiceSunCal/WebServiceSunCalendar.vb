' Wraps a SOAP web service as a client proxy. Each of the twelve remote operations gets a blocking
' function that calls Invoke and casts the first result, plus a pair of Async overloads that call
' InvokeAsync and later raise a matching Completed event. All operations share one endpoint URL,
' read from application settings in the constructor, and one credential policy. The Url and
' UseDefaultCredentials properties shadow the base ones so that default credentials, switched on
' automatically for a localhost endpoint on a high port, are switched off again when the URL moves
' elsewhere, unless the caller has set the credential choice.
Imports System.ComponentModel
Imports System.Web.Services
Namespace ServiceSunCal
    
    ''' <summary>
    ''' The binding attribute ties every operation in this class to the XML namespace also used in
    ''' each method's SOAP action, so both must change together if the service namespace changes.
    ''' DebuggerStepThrough makes the debugger step over these members rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Web Service SunCalendarSoap", [Namespace]:="SunCalService")>  _
    Public Class WebServiceSunCalendar
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the callback handed to InvokeAsync for this operation. It stays Nothing until the
        ''' first async call and is then reused for later calls, so one delegate instance serves
        ''' every call of the operation. The eleven fields below follow the same pattern, one per
        ''' operation.
        ''' </summary>
        Private GerftanEtelaatKarbarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ErsalSMSTakiOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ErsalSMSTakiZamanDarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ErsalSMSGoroohyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ErsalSMSGoroohyZamanDarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HazfSMSOperationCompleted As System.Threading.SendOrPostCallback
        
        Private NatijehSMSOperationCompleted As System.Threading.SendOrPostCallback
        
        Private NatijehSMSZamanDarOperationCompleted As System.Threading.SendOrPostCallback
        
        Private BazyabiRamzOboorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private TavizRamzOboorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MoaarefiOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ErsalBazkhordOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials was chosen on purpose, through the shadowing
        ''' property or by the constructor for a non-local URL. While it is False, the Url setter
        ''' may turn default credentials off when the endpoint leaves localhost.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Sets up the endpoint and credential policy before any call is made. Every operation
        ''' relies on Url being set here, because Invoke and InvokeAsync send requests to it.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowing Url setter below, not straight to the
            ' base property. The explicit flag is still False at this point, so the setter's reset
            ' rule is evaluated against whatever the base URL held before.
            Me.Url = Global.SunCalendar.My.MySettings.Default.SunCalendar_ServiceSunCal_Web_x0020_Service_x0020_SunCalendar
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Assigns through the shadowing property, which sets the flag to True; the next
                ' line then puts it back to False. The order matters: swapping these two lines
                ' would leave the flag True and disable the automatic reset.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a remote endpoint, the current base credential setting is treated as final,
                ' so later Url changes never touch it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base property, so this setter runs only when the caller holds a reference
        ''' typed as this class. A reference typed as the base protocol class bypasses the
        ''' credential reset.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to the base property directly so the flag stays False. A later move
                    ' back to localhost therefore does not re-enable credentials, because only the
                    ' constructor turns them on.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that every assignment made through this class, True or
        ''' False, marks the credential choice as explicit. After any such assignment, the Url
        ''' setter stops adjusting credentials.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised after GerftanEtelaatKarbarAsync finishes, whether it succeeded, failed or was
        ''' cancelled. The remaining events follow the same pattern, one per operation, each with
        ''' its own handler and argument types.
        ''' </summary>
        Public Event GerftanEtelaatKarbarCompleted As GerftanEtelaatKarbarCompletedEventHandler
        
        Public Event ErsalSMSTakiCompleted As ErsalSMSTakiCompletedEventHandler
        
        Public Event ErsalSMSTakiZamanDarCompleted As ErsalSMSTakiZamanDarCompletedEventHandler
        
        Public Event ErsalSMSGoroohyCompleted As ErsalSMSGoroohyCompletedEventHandler
        
        Public Event ErsalSMSGoroohyZamanDarCompleted As ErsalSMSGoroohyZamanDarCompletedEventHandler
        
        Public Event HazfSMSCompleted As HazfSMSCompletedEventHandler
        
        Public Event NatijehSMSCompleted As NatijehSMSCompletedEventHandler
        
        Public Event NatijehSMSZamanDarCompleted As NatijehSMSZamanDarCompletedEventHandler
        
        Public Event BazyabiRamzOboorCompleted As BazyabiRamzOboorCompletedEventHandler
        
        Public Event TavizRamzOboorCompleted As TavizRamzOboorCompletedEventHandler
        
        Public Event MoaarefiCompleted As MoaarefiCompletedEventHandler
        
        Public Event ErsalBazkhordCompleted As ErsalBazkhordCompletedEventHandler
        
        ''' <summary>
        ''' Document/literal with wrapped parameters: the request element takes the method name, and
        ''' each argument becomes a child element named after the parameter. Renaming a parameter
        ''' here therefore changes the XML sent to the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/GerftanEtelaatKarbar", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GerftanEtelaatKarbar(ByVal Username As String, ByVal Password As String) As UserItem
            ' Invoke looks up the SOAP metadata by this method name, so the string must match the
            ' function name exactly. The argument array order must match the parameter list.
            ' Server faults and transport errors surface as exceptions thrown from this call.
            Dim results() As Object = Me.Invoke("GerftanEtelaatKarbar", New Object() {Username, Password})
            ' The first element of the results array is the deserialized return value. The cast
            ' succeeds only if it is a UserItem or Nothing.
            Return CType(results(0),UserItem)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, so this call cannot be told apart from other calls made the
        ''' same way when CancelAsync is used or when a completion arrives.
        ''' </summary>
        Public Overloads Sub GerftanEtelaatKarbarAsync(ByVal Username As String, ByVal Password As String)
            Me.GerftanEtelaatKarbarAsync(Username, Password, Nothing)
        End Sub
        
        Public Overloads Sub GerftanEtelaatKarbarAsync(ByVal Username As String, ByVal Password As String, ByVal userState As Object)
            ' Creates the callback delegate on first use only. It must point at the matching
            ' On…OperationCompleted method, or completions would raise the wrong event.
            If (Me.GerftanEtelaatKarbarOperationCompleted Is Nothing) Then
                Me.GerftanEtelaatKarbarOperationCompleted = AddressOf Me.OnGerftanEtelaatKarbarOperationCompleted
            End If
            ' Returns at once; the response is later handed to the callback together with
            ' userState. Results, errors and cancellation reach the caller only through the
            ' GerftanEtelaatKarbarCompleted event, never as a return value.
            Me.InvokeAsync("GerftanEtelaatKarbar", New Object() {Username, Password}, Me.GerftanEtelaatKarbarOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class's InvokeCompletedEventArgs as a plain Object and converts it
        ''' into the operation-specific event arguments.
        ''' </summary>
        Private Sub OnGerftanEtelaatKarbarOperationCompleted(ByVal arg As Object)
            ' GerftanEtelaatKarbarCompletedEvent is the hidden delegate field that Visual Basic
            ' creates for the event. When no handler is attached, the completion is dropped
            ' without a cast or an allocation.
            If (Not (Me.GerftanEtelaatKarbarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the whole Results array along with Error, Cancelled and UserState. When
                ' Error is set, the results array must not be relied on.
                RaiseEvent GerftanEtelaatKarbarCompleted(Me, New GerftanEtelaatKarbarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped literal binding. Flash travels as an XML boolean, and the string result
        ''' comes back as whatever text the server returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/ErsalSMSTaki", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ErsalSMSTaki(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn As String, ByVal Mobile As String, ByVal Flash As Boolean) As String
            ' Five arguments, in the order of the parameter list. A Nothing string is sent
            ' according to the serializer's rules, not checked here.
            Dim results() As Object = Me.Invoke("ErsalSMSTaki", New Object() {NamKarbari, Pass, Matn, Mobile, Flash})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ErsalSMSTakiAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn As String, ByVal Mobile As String, ByVal Flash As Boolean)
            Me.ErsalSMSTakiAsync(NamKarbari, Pass, Matn, Mobile, Flash, Nothing)
        End Sub
        
        Public Overloads Sub ErsalSMSTakiAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn As String, ByVal Mobile As String, ByVal Flash As Boolean, ByVal userState As Object)
            If (Me.ErsalSMSTakiOperationCompleted Is Nothing) Then
                Me.ErsalSMSTakiOperationCompleted = AddressOf Me.OnErsalSMSTakiOperationCompleted
            End If
            ' Reuses the delegate field set just above; each call still carries its own userState,
            ' so several calls may be pending at once.
            Me.InvokeAsync("ErsalSMSTaki", New Object() {NamKarbari, Pass, Matn, Mobile, Flash}, Me.ErsalSMSTakiOperationCompleted, userState)
        End Sub
        
        Private Sub OnErsalSMSTakiOperationCompleted(ByVal arg As Object)
            ' Skips the event entirely when no handler is attached; the result of that call is
            ' then not observable.
            If (Not (Me.ErsalSMSTakiCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ErsalSMSTakiCompleted(Me, New ErsalSMSTakiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Differs from ErsalSMSTaki only in taking a Date instead of the Boolean. The Date is
        ''' serialized as an XML dateTime.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/ErsalSMSTakiZamanDar", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ErsalSMSTakiZamanDar(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn As String, ByVal Mobile As String, ByVal TarikhErsal As Date) As String
            ' TarikhErsal is sent as the fifth argument in place of Flash; the argument order must
            ' still match the parameter list.
            Dim results() As Object = Me.Invoke("ErsalSMSTakiZamanDar", New Object() {NamKarbari, Pass, Matn, Mobile, TarikhErsal})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ErsalSMSTakiZamanDarAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn As String, ByVal Mobile As String, ByVal TarikhErsal As Date)
            Me.ErsalSMSTakiZamanDarAsync(NamKarbari, Pass, Matn, Mobile, TarikhErsal, Nothing)
        End Sub
        
        Public Overloads Sub ErsalSMSTakiZamanDarAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn As String, ByVal Mobile As String, ByVal TarikhErsal As Date, ByVal userState As Object)
            If (Me.ErsalSMSTakiZamanDarOperationCompleted Is Nothing) Then
                Me.ErsalSMSTakiZamanDarOperationCompleted = AddressOf Me.OnErsalSMSTakiZamanDarOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("ErsalSMSTakiZamanDar", New Object() {NamKarbari, Pass, Matn, Mobile, TarikhErsal}, Me.ErsalSMSTakiZamanDarOperationCompleted, userState)
        End Sub
        
        Private Sub OnErsalSMSTakiZamanDarOperationCompleted(ByVal arg As Object)
            If (Not (Me.ErsalSMSTakiZamanDarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ErsalSMSTakiZamanDarCompleted(Me, New ErsalSMSTakiZamanDarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes parallel arrays, Matn and Mobile, and returns an array of Long. Nothing in this
        ''' method checks that the two arrays have equal lengths; any pairing rule is up to the
        ''' server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/ErsalSMSGoroohy", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ErsalSMSGoroohy(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn() As String, ByVal Mobile() As String, ByVal Flash As Boolean) As Long()
            Dim results() As Object = Me.Invoke("ErsalSMSGoroohy", New Object() {NamKarbari, Pass, Matn, Mobile, Flash})
            ' The cast requires the server's result to deserialize as a Long array, or as Nothing.
            Return CType(results(0),Long())
        End Function
        
        Public Overloads Sub ErsalSMSGoroohyAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn() As String, ByVal Mobile() As String, ByVal Flash As Boolean)
            Me.ErsalSMSGoroohyAsync(NamKarbari, Pass, Matn, Mobile, Flash, Nothing)
        End Sub
        
        Public Overloads Sub ErsalSMSGoroohyAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn() As String, ByVal Mobile() As String, ByVal Flash As Boolean, ByVal userState As Object)
            If (Me.ErsalSMSGoroohyOperationCompleted Is Nothing) Then
                Me.ErsalSMSGoroohyOperationCompleted = AddressOf Me.OnErsalSMSGoroohyOperationCompleted
            End If
            ' The arrays are passed by reference into the argument array, so changing them before
            ' the request is serialized could change what is sent.
            Me.InvokeAsync("ErsalSMSGoroohy", New Object() {NamKarbari, Pass, Matn, Mobile, Flash}, Me.ErsalSMSGoroohyOperationCompleted, userState)
        End Sub
        
        Private Sub OnErsalSMSGoroohyOperationCompleted(ByVal arg As Object)
            If (Not (Me.ErsalSMSGoroohyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ErsalSMSGoroohyCompleted(Me, New ErsalSMSGoroohyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Here the send times are an array parallel to Matn and Mobile, and the result is an
        ''' Integer array, unlike the Long array returned by ErsalSMSGoroohy.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/ErsalSMSGoroohyZamanDar", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ErsalSMSGoroohyZamanDar(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn() As String, ByVal Mobile() As String, ByVal TarikhErsal() As Date) As Integer()
            Dim results() As Object = Me.Invoke("ErsalSMSGoroohyZamanDar", New Object() {NamKarbari, Pass, Matn, Mobile, TarikhErsal})
            ' The cast requires an Integer array; it is not interchangeable with the Long array of
            ' ErsalSMSGoroohy.
            Return CType(results(0),Integer())
        End Function
        
        Public Overloads Sub ErsalSMSGoroohyZamanDarAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn() As String, ByVal Mobile() As String, ByVal TarikhErsal() As Date)
            Me.ErsalSMSGoroohyZamanDarAsync(NamKarbari, Pass, Matn, Mobile, TarikhErsal, Nothing)
        End Sub
        
        Public Overloads Sub ErsalSMSGoroohyZamanDarAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Matn() As String, ByVal Mobile() As String, ByVal TarikhErsal() As Date, ByVal userState As Object)
            If (Me.ErsalSMSGoroohyZamanDarOperationCompleted Is Nothing) Then
                Me.ErsalSMSGoroohyZamanDarOperationCompleted = AddressOf Me.OnErsalSMSGoroohyZamanDarOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("ErsalSMSGoroohyZamanDar", New Object() {NamKarbari, Pass, Matn, Mobile, TarikhErsal}, Me.ErsalSMSGoroohyZamanDarOperationCompleted, userState)
        End Sub
        
        Private Sub OnErsalSMSGoroohyZamanDarOperationCompleted(ByVal arg As Object)
            If (Not (Me.ErsalSMSGoroohyZamanDarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ErsalSMSGoroohyZamanDarCompleted(Me, New ErsalSMSGoroohyZamanDarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes the credentials plus one identifier sent as a string, even though other operations
        ''' exchange identifiers as Long or Integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/HazfSMS", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HazfSMS(ByVal NamKarbari As String, ByVal Pass As String, ByVal ShomarehYekta As String) As String
            ' ShomarehYekta is sent as text; no conversion happens on the client side.
            Dim results() As Object = Me.Invoke("HazfSMS", New Object() {NamKarbari, Pass, ShomarehYekta})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HazfSMSAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal ShomarehYekta As String)
            Me.HazfSMSAsync(NamKarbari, Pass, ShomarehYekta, Nothing)
        End Sub
        
        Public Overloads Sub HazfSMSAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal ShomarehYekta As String, ByVal userState As Object)
            If (Me.HazfSMSOperationCompleted Is Nothing) Then
                Me.HazfSMSOperationCompleted = AddressOf Me.OnHazfSMSOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("HazfSMS", New Object() {NamKarbari, Pass, ShomarehYekta}, Me.HazfSMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnHazfSMSOperationCompleted(ByVal arg As Object)
            If (Not (Me.HazfSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HazfSMSCompleted(Me, New HazfSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a Long array, the same element type that ErsalSMSGoroohy returns, and returns one
        ''' Integer per element in whatever order the server uses.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/NatijehSMS", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NatijehSMS(ByVal NamKarbari As String, ByVal Pass As String, ByVal Yektaha() As Long) As Integer()
            ' The Long array is wrapped as a single element of the argument array, not spread out
            ' as separate arguments.
            Dim results() As Object = Me.Invoke("NatijehSMS", New Object() {NamKarbari, Pass, Yektaha})
            Return CType(results(0),Integer())
        End Function
        
        Public Overloads Sub NatijehSMSAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Yektaha() As Long)
            Me.NatijehSMSAsync(NamKarbari, Pass, Yektaha, Nothing)
        End Sub
        
        Public Overloads Sub NatijehSMSAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Yektaha() As Long, ByVal userState As Object)
            If (Me.NatijehSMSOperationCompleted Is Nothing) Then
                Me.NatijehSMSOperationCompleted = AddressOf Me.OnNatijehSMSOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("NatijehSMS", New Object() {NamKarbari, Pass, Yektaha}, Me.NatijehSMSOperationCompleted, userState)
        End Sub
        
        Private Sub OnNatijehSMSOperationCompleted(ByVal arg As Object)
            If (Not (Me.NatijehSMSCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent NatijehSMSCompleted(Me, New NatijehSMSCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a single Integer, the element type returned by ErsalSMSGoroohyZamanDar, and
        ''' returns a string rather than an array.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/NatijehSMSZamanDar", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function NatijehSMSZamanDar(ByVal NamKarbari As String, ByVal Pass As String, ByVal Yekta As Integer) As String
            ' Yekta is boxed into the argument array and sent as an XML int.
            Dim results() As Object = Me.Invoke("NatijehSMSZamanDar", New Object() {NamKarbari, Pass, Yekta})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub NatijehSMSZamanDarAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Yekta As Integer)
            Me.NatijehSMSZamanDarAsync(NamKarbari, Pass, Yekta, Nothing)
        End Sub
        
        Public Overloads Sub NatijehSMSZamanDarAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal Yekta As Integer, ByVal userState As Object)
            If (Me.NatijehSMSZamanDarOperationCompleted Is Nothing) Then
                Me.NatijehSMSZamanDarOperationCompleted = AddressOf Me.OnNatijehSMSZamanDarOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("NatijehSMSZamanDar", New Object() {NamKarbari, Pass, Yekta}, Me.NatijehSMSZamanDarOperationCompleted, userState)
        End Sub
        
        Private Sub OnNatijehSMSZamanDarOperationCompleted(ByVal arg As Object)
            If (Not (Me.NatijehSMSZamanDarCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent NatijehSMSZamanDarCompleted(Me, New NatijehSMSZamanDarCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike most operations, this one sends no password; only NamKarbari and Email go to the
        ''' server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/BazyabiRamzOboor", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function BazyabiRamzOboor(ByVal NamKarbari As String, ByVal Email As String) As String
            ' Two arguments, in the order of the parameter list.
            Dim results() As Object = Me.Invoke("BazyabiRamzOboor", New Object() {NamKarbari, Email})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub BazyabiRamzOboorAsync(ByVal NamKarbari As String, ByVal Email As String)
            Me.BazyabiRamzOboorAsync(NamKarbari, Email, Nothing)
        End Sub
        
        Public Overloads Sub BazyabiRamzOboorAsync(ByVal NamKarbari As String, ByVal Email As String, ByVal userState As Object)
            If (Me.BazyabiRamzOboorOperationCompleted Is Nothing) Then
                Me.BazyabiRamzOboorOperationCompleted = AddressOf Me.OnBazyabiRamzOboorOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("BazyabiRamzOboor", New Object() {NamKarbari, Email}, Me.BazyabiRamzOboorOperationCompleted, userState)
        End Sub
        
        Private Sub OnBazyabiRamzOboorOperationCompleted(ByVal arg As Object)
            If (Not (Me.BazyabiRamzOboorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent BazyabiRamzOboorCompleted(Me, New BazyabiRamzOboorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the current Pass and NewPass side by side. Because the arguments are positional,
        ''' swapping them in the array would swap them on the wire.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/TavizRamzOboor", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TavizRamzOboor(ByVal NamKarbari As String, ByVal Pass As String, ByVal NewPass As String) As String
            ' Pass is the second argument and NewPass the third.
            Dim results() As Object = Me.Invoke("TavizRamzOboor", New Object() {NamKarbari, Pass, NewPass})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub TavizRamzOboorAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal NewPass As String)
            Me.TavizRamzOboorAsync(NamKarbari, Pass, NewPass, Nothing)
        End Sub
        
        Public Overloads Sub TavizRamzOboorAsync(ByVal NamKarbari As String, ByVal Pass As String, ByVal NewPass As String, ByVal userState As Object)
            If (Me.TavizRamzOboorOperationCompleted Is Nothing) Then
                Me.TavizRamzOboorOperationCompleted = AddressOf Me.OnTavizRamzOboorOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("TavizRamzOboor", New Object() {NamKarbari, Pass, NewPass}, Me.TavizRamzOboorOperationCompleted, userState)
        End Sub
        
        Private Sub OnTavizRamzOboorOperationCompleted(ByVal arg As Object)
            If (Not (Me.TavizRamzOboorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TavizRamzOboorCompleted(Me, New TavizRamzOboorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes four strings and no password; any validation of the two email values is left to
        ''' the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/Moaarefi", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Moaarefi(ByVal EmailDoost As String, ByVal NamKarbar As String, ByVal EmailKarbar As String, ByVal NevshtehKarbar As String) As String
            ' Four arguments, in the order of the parameter list.
            Dim results() As Object = Me.Invoke("Moaarefi", New Object() {EmailDoost, NamKarbar, EmailKarbar, NevshtehKarbar})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub MoaarefiAsync(ByVal EmailDoost As String, ByVal NamKarbar As String, ByVal EmailKarbar As String, ByVal NevshtehKarbar As String)
            Me.MoaarefiAsync(EmailDoost, NamKarbar, EmailKarbar, NevshtehKarbar, Nothing)
        End Sub
        
        Public Overloads Sub MoaarefiAsync(ByVal EmailDoost As String, ByVal NamKarbar As String, ByVal EmailKarbar As String, ByVal NevshtehKarbar As String, ByVal userState As Object)
            If (Me.MoaarefiOperationCompleted Is Nothing) Then
                Me.MoaarefiOperationCompleted = AddressOf Me.OnMoaarefiOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("Moaarefi", New Object() {EmailDoost, NamKarbar, EmailKarbar, NevshtehKarbar}, Me.MoaarefiOperationCompleted, userState)
        End Sub
        
        Private Sub OnMoaarefiOperationCompleted(ByVal arg As Object)
            If (Not (Me.MoaarefiCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MoaarefiCompleted(Me, New MoaarefiCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes four strings and no password, like Moaarefi; the parameter order here starts with
        ''' EmailKarbar.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("SunCalService/ErsalBazkhord", RequestNamespace:="SunCalService", ResponseNamespace:="SunCalService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ErsalBazkhord(ByVal EmailKarbar As String, ByVal NamKarbar As String, ByVal Onvan As String, ByVal Matn As String) As String
            ' EmailKarbar goes first in the array, matching this method's parameter order rather
            ' than Moaarefi's.
            Dim results() As Object = Me.Invoke("ErsalBazkhord", New Object() {EmailKarbar, NamKarbar, Onvan, Matn})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ErsalBazkhordAsync(ByVal EmailKarbar As String, ByVal NamKarbar As String, ByVal Onvan As String, ByVal Matn As String)
            Me.ErsalBazkhordAsync(EmailKarbar, NamKarbar, Onvan, Matn, Nothing)
        End Sub
        
        Public Overloads Sub ErsalBazkhordAsync(ByVal EmailKarbar As String, ByVal NamKarbar As String, ByVal Onvan As String, ByVal Matn As String, ByVal userState As Object)
            If (Me.ErsalBazkhordOperationCompleted Is Nothing) Then
                Me.ErsalBazkhordOperationCompleted = AddressOf Me.OnErsalBazkhordOperationCompleted
            End If
            ' The same userState rules as the other async calls apply.
            Me.InvokeAsync("ErsalBazkhord", New Object() {EmailKarbar, NamKarbar, Onvan, Matn}, Me.ErsalBazkhordOperationCompleted, userState)
        End Sub
        
        Private Sub OnErsalBazkhordOperationCompleted(ByVal arg As Object)
            ' As with the other completion handlers, results of calls made while no handler is
            ' attached are discarded.
            If (Not (Me.ErsalBazkhordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ErsalBazkhordCompleted(Me, New ErsalBazkhordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending async call started with this exact userState object. Calls of
        ''' different operations can share one state object, so callers that need to cancel should
        ''' pass a distinct object per call.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing URL counts as not local, so the Url setter and the constructor never reset
            ' credentials because of a missing address.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes the Uri constructor throw UriFormatException,
            ' which reaches the caller of the constructor or of the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
