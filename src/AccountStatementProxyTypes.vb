' The enums and asynchronous-call types (...CompletedEventHandler, ...CompletedEventArgs) that the
' account-statement service proxies AcstWebReference, SOAArabicservice, DRAMENOWebReference and
' Capitalgain.AccountStatementService share: one set, in the root namespace where each proxy's
' namespace finds it.

' The service description is not at hand, so only member names in use or suggested here are
' declared. XmlSerializer sends the member name, so a name must match the service's enum.
'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
Public Enum StatementFrom
    
    '''<remarks/>
    KBOLT
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/AcstWebService/AccountStatementService")>  _
Public Enum StatementType
    
    '''<remarks/>
    Summary
    
    '''<remarks/>
    Detailed
End Enum

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values of the finished call, in the order they were supplied; Result reads only
    ''' element 0, and nothing reassigns the field once the constructor has set it.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only code inside this assembly can build one; handlers receive it as the e
    ''' argument of PrintAccountStatementCompletedEventHandler after the call ends with data, an
    ''' error or a cancellation.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        ' The base stores exception as Error, cancelled as Cancelled and userState as UserState,
        ' and Result depends on the first two; VB requires this call to be the first statement in
        ' the constructor.
        MyBase.New(exception, cancelled, userState)
        ' Keeps the caller's array itself rather than a copy, so a later change to its elements
        ' shows through Result.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' Tests Error before Cancelled: a non-null Error is thrown again inside a
            ' TargetInvocationException, otherwise a cancellation throws
            ' InvalidOperationException, so a failed call never reaches the index below.
            Me.RaiseExceptionIfNecessary
            ' Object to Byte() is a reference conversion: a byte array comes back as the same
            ' instance, Nothing stays Nothing, any other element type throws InvalidCastException,
            ' and an empty results array throws IndexOutOfRangeException.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub EMailAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As EMailAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class EMailAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same layout as the other completion args; here element 0 is expected to hold a Boolean.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Handlers typed as EMailAccountStatementCompletedEventHandler receive this object; only
    ''' results is kept here, and the other three arguments go to the base.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            ' Must stay ahead of the index: if results were Nothing alongside a stored error, the
            ' handler still sees the wrapped error and not a NullReferenceException.
            Me.RaiseExceptionIfNecessary
            ' Object to Boolean follows VB conversion rules, not a bare unbox: Nothing yields
            ' False, so a missing value reads like a real False, and a string such as "True" is
            ' also accepted.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub FaxAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As FaxAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class FaxAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Private and fixed once the constructor returns, like the same field in every other args type
    ''' here.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Passed to FaxAccountStatementCompletedEventHandler; userState comes back unchanged through
    ''' UserState, which lets one handler tell overlapping calls apart.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            ' A cancelled call throws here even if results holds a value, so a handler that may
            ' see a cancellation should test Cancelled before reading Result.
            Me.RaiseExceptionIfNecessary
            ' Same Boolean conversion as the e-mail result: a boxed True returns True, and Nothing
            ' returns False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub AXA_PrintInlandAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As AXA_PrintInlandAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AXA_PrintInlandAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Index 0 carries the byte array the call produced; any further elements are never read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Raised through AXA_PrintInlandAccountStatementCompletedEventHandler; nothing checks results
    ''' here, so a Nothing or empty array only shows up when Result is read after a successful call.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' Example: with Error set and Cancelled also True, the exception thrown is
            ' TargetInvocationException, because Error is tested first.
            Me.RaiseExceptionIfNecessary
            ' Every read returns the same array instance, so a handler that edits the bytes
            ' changes them for any later reader of Result.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub PrintAccountStatementwithPasswordCompletedEventHandler(ByVal sender As Object, ByVal e As PrintAccountStatementwithPasswordCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PrintAccountStatementwithPasswordCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Read only at index 0, by Result below.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' The three base arguments are not inspected here, so a cancelled flag and an exception may
    ''' both be passed; Result then reports the exception.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' The thrown TargetInvocationException keeps the original error as its InnerException,
            ' so code catching it should look there for the cause.
            Me.RaiseExceptionIfNecessary
            ' Returns Nothing when element 0 is Nothing, so a handler should test for Nothing
            ' before reading Length.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub UTIML_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As UTIML_PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UTIML_PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Written once by the constructor; no other member of the class writes it.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Built for UTIML_PrintAccountStatementCompletedEventHandler; the parameter results has the
    ''' same name as the field, which is why the assignment below needs Me.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' Me. selects the field; without it the parameter would be assigned to itself and the
        ' field would stay Nothing, making every Result read fail.
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' Reading Error or Cancelled directly never throws; only Result goes through this
            ' check.
            Me.RaiseExceptionIfNecessary
            ' Element 0 must be a Byte() or Nothing; anything else throws InvalidCastException.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub INLAND_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As INLAND_PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class INLAND_PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the output values of this call; index 0 is the one Result exposes.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Delivered through INLAND_PrintAccountStatementCompletedEventHandler; a successful call
    ''' passes exception as Nothing and cancelled as False, which is what lets Result return data.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' Returns quietly only when Error is Nothing and Cancelled is False; then the cast
            ' below runs.
            Me.RaiseExceptionIfNecessary
            ' Example: with results holding one byte array of 2048 bytes, Result returns that
            ' array and its Length is 2048.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub AXISMF_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As AXISMF_PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AXISMF_PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Element 0 is expected to be a byte array; the array is never resized or cleared by this
    ''' class.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with AXISMF_PrintAccountStatementCompletedEventHandler and built the same way as
    ''' every args type in this file.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' The check repeats on every read, so each access to Result on a failed call throws a
            ' new exception.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub ARABIC_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As ARABIC_PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ARABIC_PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The only state this class keeps itself; everything else lives in the base.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Reaches handlers typed ARABIC_PrintAccountStatementCompletedEventHandler; the three trailing
    ''' arguments keep their base meaning unchanged.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' A user cancel surfaces here as InvalidOperationException, so reading Result without
            ' first checking Cancelled turns a cancel into an exception.
            Me.RaiseExceptionIfNecessary
            ' A Byte() of length zero is returned as is, not as Nothing; callers must handle both
            ' an empty and a missing result.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub RelianceNewSOa_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As RelianceNewSOa_PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RelianceNewSOa_PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Outputs of the call, with index 0 read by Result.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Args for RelianceNewSOa_PrintAccountStatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Unlike the Boolean results, Nothing is not turned into a default value here; it
            ' passes straight through.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub UTIUNPAID_PrintLetterCompletedEventHandler(ByVal sender As Object, ByVal e As UTIUNPAID_PrintLetterCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UTIUNPAID_PrintLetterCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Result reads a Byte() at index 0 here too, even though this call is not an account-statement
    ''' print.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with UTIUNPAID_PrintLetterCompletedEventHandler; results is stored before any caller
    ''' can read Result, since the args exist only after this constructor returns.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Example: if element 0 held a String instead of bytes, this line would throw
            ' InvalidCastException rather than convert it.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub PrintAccountStatementINExcelCompletedEventHandler(ByVal sender As Object, ByVal e As PrintAccountStatementINExcelCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PrintAccountStatementINExcelCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the outputs in the order supplied; Result never reads past index 0.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with PrintAccountStatementINExcelCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' Runs on every read, not only the first, so a stored error is thrown again each time
            ' the getter is called.
            Me.RaiseExceptionIfNecessary
            ' Typed Byte() like most results in this file, so callers use the bytes from Result
            ' without a further cast.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub FlexibleAssetStatementCompletedEventHandler(ByVal sender As Object, ByVal e As FlexibleAssetStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class FlexibleAssetStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same single-field layout as its siblings.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Used by FlexibleAssetStatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' A handler that only wants to log a failure can read Error instead, which holds the
            ' exception passed to the constructor without the TargetInvocationException wrapper.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub RcinformationPrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As RcinformationPrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RcinformationPrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Index 0 holds the byte array this call produced.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' For RcinformationPrintAccountStatementCompletedEventHandler; the _test type further down has
    ''' the same layout but is a separate type, so the two handler delegates are not
    ''' interchangeable.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the stored reference; no bytes are copied.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub PrintUtiPortfolioStatementCompletedEventHandler(ByVal sender As Object, ByVal e As PrintUtiPortfolioStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PrintUtiPortfolioStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Kept private so handlers reach the value only through Result and its checks.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with PrintUtiPortfolioStatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' Throws before any indexing, so Result never hides a failure behind a cast error.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub RcinformationPrintAccountStatement_testCompletedEventHandler(ByVal sender As Object, ByVal e As RcinformationPrintAccountStatement_testCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RcinformationPrintAccountStatement_testCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the outputs for the _test variant of the call.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with RcinformationPrintAccountStatement_testCompletedEventHandler; apart from the
    ''' names it behaves exactly like RcinformationPrintAccountStatementCompletedEventArgs.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing in element 0 gives a Nothing result, not an exception.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub Dormant_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As Dormant_PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class Dormant_PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Only element 0 is ever read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with Dormant_PrintAccountStatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' With cancelled True and exception Nothing, this throws InvalidOperationException.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub SpecialSOAs_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As SpecialSOAs_PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SpecialSOAs_PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values of this call.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with SpecialSOAs_PrintAccountStatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Element 0 must be a Byte() or Nothing for this line to succeed.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub PANBAsed_PrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As PANBAsed_PrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PANBAsed_PrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values, read at index 0.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with PANBAsed_PrintAccountStatementCompletedEventHandler; the _New type further down
    ''' has its own args type with the same layout.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' No result is returned from a failed or cancelled call; this line throws first.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub UTI_WarrentletterCompletedEventHandler(ByVal sender As Object, ByVal e As UTI_WarrentletterCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UTI_WarrentletterCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the letter call's outputs.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with UTI_WarrentletterCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the stored Byte() unchanged.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub Print_UtiDividendsummarySOACompletedEventHandler(ByVal sender As Object, ByVal e As Print_UtiDividendsummarySOACompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class Print_UtiDividendsummarySOACompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values of the summary call.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with Print_UtiDividendsummarySOACompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' A single-byte result returns an array of Length 1, just like any other size.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub UTI_PrintRCletterCompletedEventHandler(ByVal sender As Object, ByVal e As UTI_PrintRCletterCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UTI_PrintRCletterCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values, index 0 in use.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with UTI_PrintRCletterCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Same reference cast as the other Byte() results.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub PrintAgentwiseSOACompletedEventHandler(ByVal sender As Object, ByVal e As PrintAgentwiseSOACompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PrintAgentwiseSOACompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Element 0 may hold any type here, since Result below does not narrow it.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with PrintAgentwiseSOACompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Object
        Get
            ' The check still runs even though the cast below cannot fail.
            Me.RaiseExceptionIfNecessary
            ' CType to Object is an identity conversion: the element comes back exactly as stored,
            ' Nothing included, and the caller must cast it to whatever type it needs.
            Return CType(Me.results(0),Object)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub Print_CapitalGainStatementCompletedEventHandler(ByVal sender As Object, ByVal e As Print_CapitalGainStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class Print_CapitalGainStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values of the capital-gain call.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with Print_CapitalGainStatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns Nothing when the call produced Nothing at index 0.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub Print_STTLetterCompletedEventHandler(ByVal sender As Object, ByVal e As Print_STTLetterCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class Print_STTLetterCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values of the letter call.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with Print_STTLetterCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Throws InvalidCastException if element 0 is not a byte array.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub RMF_AllotmentAndRedemptionCompletedEventHandler(ByVal sender As Object, ByVal e As RMF_AllotmentAndRedemptionCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class RMF_AllotmentAndRedemptionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values, index 0 read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with RMF_AllotmentAndRedemptionCompletedEventHandler;
    ''' Print_AllotmentAndRedemptionCompletedEventArgs below has the same layout but is a separate
    ''' type.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the stored array itself.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub Print_AllotmentAndRedemptionCompletedEventHandler(ByVal sender As Object, ByVal e As Print_AllotmentAndRedemptionCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class Print_AllotmentAndRedemptionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values, index 0 read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with Print_AllotmentAndRedemptionCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Same reference cast as the RMF variant above.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub print_axiseditablesoastatementCompletedEventHandler(ByVal sender As Object, ByVal e As print_axiseditablesoastatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class print_axiseditablesoastatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values of this call.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with print_axiseditablesoastatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Element 0 must be a Byte() or Nothing.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub PANBAsed_PrintAccountStatement_NewCompletedEventHandler(ByVal sender As Object, ByVal e As PANBAsed_PrintAccountStatement_NewCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PANBAsed_PrintAccountStatement_NewCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values, read at index 0.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with PANBAsed_PrintAccountStatement_NewCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Same conversion as the PANBAsed args above.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub TestrcintimationCompletedEventHandler(ByVal sender As Object, ByVal e As TestrcintimationCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class TestrcintimationCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Element 0 is read as a Short here, the only numeric result in this file.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with TestrcintimationCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Short
        Get
            ' Must run first, because a failed call with Nothing in results would otherwise
            ' quietly read as 0 below.
            Me.RaiseExceptionIfNecessary
            ' VB conversion, not an unbox: a boxed Integer 12 gives 12, Nothing gives 0, a Double
            ' 2.5 gives 2 because halves round to even, and 40000 throws OverflowException since
            ' Short stops at 32767.
            Return CType(Me.results(0),Short)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub generatepdfCompletedEventHandler(ByVal sender As Object, ByVal e As generatepdfCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class generatepdfCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Element 0 is read as a String.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with generatepdfCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing stays Nothing, a String passes unchanged, and under VB conversion a boxed
            ' Integer 42 becomes "42".
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub print_NctLetterCompletedEventHandler(ByVal sender As Object, ByVal e As print_NctLetterCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class print_NctLetterCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values of the letter call.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with print_NctLetterCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the stored Byte() or Nothing.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub INLAND_BulkDividendPrintAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As INLAND_BulkDividendPrintAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class INLAND_BulkDividendPrintAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values of the bulk call.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with INLAND_BulkDividendPrintAccountStatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Same reference cast as INLAND_PrintAccountStatementCompletedEventArgs above.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub WELNEREX_PANbasedPrintPortfolioStatementCompletedEventHandler(ByVal sender As Object, ByVal e As WELNEREX_PANbasedPrintPortfolioStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class WELNEREX_PANbasedPrintPortfolioStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values, read at index 0.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with WELNEREX_PANbasedPrintPortfolioStatementCompletedEventHandler.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the stored array; no conversion of its contents happens.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0")>  _
Public Delegate Sub WELNEREX_PANPortfolioAccountStatementCompletedEventHandler(ByVal sender As Object, ByVal e As WELNEREX_PANPortfolioAccountStatementCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class WELNEREX_PANPortfolioAccountStatementCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Output values, read at index 0.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Paired with WELNEREX_PANPortfolioAccountStatementCompletedEventHandler, the last of the args
    ''' types in this file, and built the same way as the others.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Byte()
        Get
            ' Throws on a stored error or a cancellation before the index is touched.
            Me.RaiseExceptionIfNecessary
            ' Element 0 must be a Byte() or Nothing; an empty results array throws
            ' IndexOutOfRangeException here.
            Return CType(Me.results(0),Byte())
        End Get
    End Property
End Class
