' Seven result wrappers for asynchronous statement-printing calls, all with the same shape. Each
' passes an error, a cancelled flag and a user-state token to AsyncCompletedEventArgs, and keeps
' the raw results array for itself. Reading Result first lets the base class throw if the call
' failed or was cancelled, and only then unboxes the first slot as a byte array. The classes share
' no state; each instance owns only the array it was built with.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace AccountStatementService

    ''' <summary>
    ''' These attributes mark the class as tool generated, make the debugger step over its members,
    ''' and have designers open it as code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Print_AccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only index 0 is ever read, so extra slots are ignored. This field holds the caller's
        ''' array reference rather than a copy, so later changes to that array show through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend scope limits construction to this assembly. The exception and cancelled values go
        ''' straight to the base class, which later decides whether Result may be read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' If Error is set, this throws a TargetInvocationException wrapping it; otherwise,
                ' if the call was cancelled, it throws an InvalidOperationException. Either way a
                ' failed call never reaches the cast below.
                Me.RaiseExceptionIfNecessary
                ' A Nothing array throws NullReferenceException, an empty one throws
                ' IndexOutOfRangeException, and a slot of another type throws
                ' InvalidCastException. A Nothing slot returns Nothing. For example, results = {a
                ' 1024-byte array} returns that same 1024-byte array.
                Return CType(results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class INLAND_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' The check must run before the cast; swapping these two lines would let the cast
                ' run on a failed or cancelled call's results.
                Me.RaiseExceptionIfNecessary
                Return CType(results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Dormant_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(results(0),Byte())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UTISpecialSOAs_PrintCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Result is recomputed on every access, so each read repeats both the error check
                ' and the cast.
                Me.RaiseExceptionIfNecessary
                Return CType(results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SpecialSOAs_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(results(0),Byte())
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1038.0"),  _
     System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PANBAsed_PrintAccountStatementCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(results(0),Byte())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' DebuggerStepThroughAttribute is the full name of the DebuggerStepThrough attribute used
    ''' above, so its effect is identical.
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
        
        '''<remarks/>
        Public ReadOnly Property Result() As Byte()
            Get
                ' Because the guard runs before results is touched, a cancelled call throws here
                ' even when results is Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(results(0),Byte())
            End Get
        End Property
    End Class
    
End Namespace
