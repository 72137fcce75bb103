' Holds completion arguments for eight asynchronous statement-printing SOAP operations, one class
' per operation, and each class returns a byte array. Every class follows the same path: the
' proxy's completion handler passes the raw result array, any error, the cancelled flag and the
' caller's userState into the Friend constructor. The caller then reads Result inside its
' completed-event handler. Result first rethrows a failure or cancellation, and only after that
' does it cast the first element of the array to Byte(). Because the constructors are Friend, only
' code in this assembly can create these objects.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Solderelmfsoa


    ''' <summary>
    ''' Completion data for Print_AccountStatement; the statement arrives as a byte array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_AccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Element 0 is the operation's return value, already decoded from the SOAP response.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Error, cancellation and userState go to AsyncCompletedEventArgs, which drives the check
        ''' that Result makes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Reading this after a failed call throws instead of returning Nothing, so check Error or
        ''' Cancelled first to avoid the exception.
        ''' </summary>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast is safe only after the base check has passed, because a failed call may
                ' leave no usable element.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for INLAND_PrintAccountStatement; it has the same shape and checks as the
    ''' class above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class INLAND_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                ' A cancelled call raises InvalidOperationException here, and a faulted call
                ' raises an exception that wraps the original error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for Dormant_PrintAccountStatement.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Dormant_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is stored as given and is not copied; its first slot is read lazily.
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for UTISpecialSOAs_Print.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UTISpecialSOAs_PrintCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the byte array produced for this call, after the base check.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for SpecialSOAs_PrintAccountStatement.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SpecialSOAs_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' A successful reply that carries no bytes comes back as Nothing from this cast
                ' rather than throwing.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for PANBAsed_PrintAccountStatement.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PANBAsed_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' Gives back the returned statement bytes once the base check has confirmed that
                ' the call succeeded.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for RcinformationPrintAccountStatement_task.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RcinformationPrintAccountStatement_taskCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for Print_AccountStatementStream; despite the name, the result is still a
    ''' whole byte array, not a stream.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_AccountStatementStreamCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                ' The result is cast to Byte(), matching every other class in this namespace.
                Return CType(Me.results(0),Byte())
            End Get
        End Property
    End Class
End Namespace
