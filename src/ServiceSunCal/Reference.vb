' Defines the data shape and the asynchronous-completion types used when calling an XML web
' service in the SunCalService namespace. UserItem is a plain property bag that XmlSerializer
' turns into XML and back, with one element per public property. Each CompletedEventArgs class
' keeps the object array handed to its constructor and exposes element 0 through Result, cast to
' that operation's result type. Result first rethrows any error or cancellation recorded in the
' base class. The delegates at the end fix the handler signature that pairs a sender with each of
' these argument types.
Option Strict On
Option Explicit On


Namespace ServiceSunCal
    
    ''' <summary>
    ''' XmlType places UserItem in the SunCalService XML namespace, so incoming elements must carry
    ''' that namespace to bind to these properties. DebuggerStepThrough makes the debugger step over
    ''' the accessors rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.17929"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="SunCalService")>  _
    Public Class UserItem
        
        ''' <summary>
        ''' The backing fields hold values exactly as assigned, and no property checks or normalizes
        ''' its input. A new UserItem therefore starts with Guid.Empty, Nothing in every String,
        ''' Date.MinValue in both dates, 0 in every Integer and False in every Boolean.
        ''' </summary>
        Private idField As System.Guid
        
        Private namKarbarField As String
        
        Private ramzField As String
        
        Private emailField As String
        
        ''' <summary>
        ''' Nothing ties this date to tarikhPayanField, so an end earlier than the start is stored
        ''' without complaint.
        ''' </summary>
        Private tarikhShoroField As Date
        
        Private tarikhPayanField As Date
        
        ''' <summary>
        ''' These three Integer fields accept any Int32 value, negatives included, with no range
        ''' check here.
        ''' </summary>
        Private etebarField As Integer
        
        Private qymatFarsiField As Integer
        
        Private qymatLatinField As Integer
        
        ''' <summary>
        ''' The six Boolean flags are independent of one another, and setting one never changes
        ''' another.
        ''' </summary>
        Private sMSField As Boolean
        
        Private sMSGoroohyField As Boolean
        
        Private sMSFlashField As Boolean
        
        Private sMSNatijehField As Boolean
        
        Private sMSWapField As Boolean
        
        Private sunUpdateField As Boolean
        
        ''' <summary>
        ''' Kept as String, unlike the numeric fields above, so whatever text arrives is stored
        ''' as-is without parsing.
        ''' </summary>
        Private tedadErsalyField As String
        
        ''' <summary>
        ''' XmlSerializer reads and writes through these public properties, not the private fields.
        ''' With no XmlElement attribute, each element name is the property name, so renaming a
        ''' property changes the XML it maps to and breaks matching with the service.
        ''' </summary>
        Public Property ID() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        Public Property NamKarbar() As String
            Get
                Return Me.namKarbarField
            End Get
            Set
                Me.namKarbarField = value
            End Set
        End Property
        
        Public Property Ramz() As String
            Get
                Return Me.ramzField
            End Get
            Set
                Me.ramzField = value
            End Set
        End Property
        
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Date values are written as XML dateTime text. A value left unset goes out as
        ''' Date.MinValue rather than being omitted.
        ''' </summary>
        Public Property TarikhShoro() As Date
            Get
                Return Me.tarikhShoroField
            End Get
            Set
                Me.tarikhShoroField = value
            End Set
        End Property
        
        Public Property TarikhPayan() As Date
            Get
                Return Me.tarikhPayanField
            End Get
            Set
                Me.tarikhPayanField = value
            End Set
        End Property
        
        Public Property Etebar() As Integer
            Get
                Return Me.etebarField
            End Get
            Set
                Me.etebarField = value
            End Set
        End Property
        
        Public Property QymatFarsi() As Integer
            Get
                Return Me.qymatFarsiField
            End Get
            Set
                Me.qymatFarsiField = value
            End Set
        End Property
        
        Public Property QymatLatin() As Integer
            Get
                Return Me.qymatLatinField
            End Get
            Set
                Me.qymatLatinField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each Boolean property is always written, because a Boolean has no Nothing state; a False
        ''' flag is still sent as an element.
        ''' </summary>
        Public Property SMS() As Boolean
            Get
                Return Me.sMSField
            End Get
            Set
                Me.sMSField = value
            End Set
        End Property
        
        Public Property SMSGoroohy() As Boolean
            Get
                Return Me.sMSGoroohyField
            End Get
            Set
                Me.sMSGoroohyField = value
            End Set
        End Property
        
        Public Property SMSFlash() As Boolean
            Get
                Return Me.sMSFlashField
            End Get
            Set
                Me.sMSFlashField = value
            End Set
        End Property
        
        Public Property SMSNatijeh() As Boolean
            Get
                Return Me.sMSNatijehField
            End Get
            Set
                Me.sMSNatijehField = value
            End Set
        End Property
        
        Public Property SMSWap() As Boolean
            Get
                Return Me.sMSWapField
            End Get
            Set
                Me.sMSWapField = value
            End Set
        End Property
        
        Public Property SunUpdate() As Boolean
            Get
                Return Me.sunUpdateField
            End Get
            Set
                Me.sunUpdateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing value here, as in the other String properties, leads XmlSerializer to leave
        ''' the element out instead of writing empty text.
        ''' </summary>
        Public Property TedadErsaly() As String
            Get
                Return Me.tedadErsalyField
            End Get
            Set
                Me.tedadErsalyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the outcome of one asynchronous call. The base class keeps the error, the
    ''' cancellation flag and the caller's userState, while this class keeps the raw results array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GerftanEtelaatKarbarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only element 0 of this array is ever read; any further elements are ignored.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend limits construction to code in the same assembly. The exception, cancelled and
        ''' userState arguments go straight to AsyncCompletedEventArgs, which exposes them as Error,
        ''' Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UserItem
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
                ' Error is set, and an InvalidOperationException when Cancelled is True, so no
                ' result is returned from a failed call.
                Me.RaiseExceptionIfNecessary
                ' Option Strict On requires this explicit CType from Object. If the array is
                ' Nothing or empty, indexing throws; a Nothing element yields Nothing; an element
                ' of another type throws InvalidCastException.
                Return CType(Me.results(0),UserItem)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ErsalSMSTakiCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same construction as the other argument classes: the base class receives error state and
        ''' this class stores the results array reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The result is text, checked for error or cancellation in the same way as UserItem's
        ''' result above.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ErsalSMSTakiZamanDarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Identical in shape to ErsalSMSTakiCompletedEventArgs, but a separate type, so each
        ''' operation's handler receives its own argument class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ErsalSMSGoroohyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Unlike the other group-send result, this one is a Long array. The cast returns the same
        ''' array object stored in results, so changes a handler makes to it are seen by any later
        ''' reader of Result.
        ''' </summary>
        Public ReadOnly Property Result() As Long()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Long())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ErsalSMSGoroohyZamanDarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The result here is an Integer array, not the Long array of
        ''' ErsalSMSGoroohyCompletedEventArgs, so code handling both operations cannot share one
        ''' result type.
        ''' </summary>
        Public ReadOnly Property Result() As Integer()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HazfSMSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result repeats the error check on every access, so a failed call throws each
        ''' time Result is read, not just the first.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class NatijehSMSCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns an Integer array. An empty array and Nothing are distinct cases that a caller
        ''' must tell apart, since this getter passes either through unchanged.
        ''' </summary>
        Public ReadOnly Property Result() As Integer()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class NatijehSMSZamanDarCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Unlike NatijehSMSCompletedEventArgs, this variant yields a String, so the two results
        ''' cannot be handled by the same code without conversion.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class BazyabiRamzOboorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The String result passes through the same error and cancellation check before the cast.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TavizRamzOboorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' As in the other String results, a Nothing first element comes back as Nothing rather
        ''' than an empty string.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MoaarefiCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A wrong-typed first element surfaces here as an InvalidCastException, and only when
        ''' Result is read, not at construction.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ErsalBazkhordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The last String-result class follows the same pattern: check error state, then cast
        ''' element 0.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' A handler with this signature receives the sender and the matching arguments. Reading
    ''' e.Result for a failed or cancelled call throws, so check e.Error and e.Cancelled before it.
    ''' </summary>
    Public Delegate Sub GerftanEtelaatKarbarCompletedEventHandler(ByVal sender As Object, ByVal e As GerftanEtelaatKarbarCompletedEventArgs)
    
    ''' <summary>
    ''' Each delegate accepts only its own argument type, so handlers for different operations
    ''' cannot be swapped without a compile error.
    ''' </summary>
    Public Delegate Sub ErsalSMSTakiCompletedEventHandler(ByVal sender As Object, ByVal e As ErsalSMSTakiCompletedEventArgs)
    
    Public Delegate Sub ErsalSMSTakiZamanDarCompletedEventHandler(ByVal sender As Object, ByVal e As ErsalSMSTakiZamanDarCompletedEventArgs)
    
    Public Delegate Sub ErsalSMSGoroohyCompletedEventHandler(ByVal sender As Object, ByVal e As ErsalSMSGoroohyCompletedEventArgs)
    
    Public Delegate Sub ErsalSMSGoroohyZamanDarCompletedEventHandler(ByVal sender As Object, ByVal e As ErsalSMSGoroohyZamanDarCompletedEventArgs)
    
    Public Delegate Sub HazfSMSCompletedEventHandler(ByVal sender As Object, ByVal e As HazfSMSCompletedEventArgs)
    
    ''' <summary>
    ''' The argument's UserState returns whatever object was handed to the base constructor, which
    ''' lets one handler tell apart several outstanding calls.
    ''' </summary>
    Public Delegate Sub NatijehSMSCompletedEventHandler(ByVal sender As Object, ByVal e As NatijehSMSCompletedEventArgs)
    
    Public Delegate Sub NatijehSMSZamanDarCompletedEventHandler(ByVal sender As Object, ByVal e As NatijehSMSZamanDarCompletedEventArgs)
    
    Public Delegate Sub BazyabiRamzOboorCompletedEventHandler(ByVal sender As Object, ByVal e As BazyabiRamzOboorCompletedEventArgs)
    
    Public Delegate Sub TavizRamzOboorCompletedEventHandler(ByVal sender As Object, ByVal e As TavizRamzOboorCompletedEventArgs)
    
    Public Delegate Sub MoaarefiCompletedEventHandler(ByVal sender As Object, ByVal e As MoaarefiCompletedEventArgs)
    
    ''' <summary>
    ''' Like the others, this handler type returns nothing, so any outcome must be taken from e
    ''' rather than given back to the caller.
    ''' </summary>
    Public Delegate Sub ErsalBazkhordCompletedEventHandler(ByVal sender As Object, ByVal e As ErsalBazkhordCompletedEventArgs)
    
End Namespace
