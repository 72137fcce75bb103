Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Configuration
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher

''' <summary>
''' The webHttp endpoint behaviour of SmartService. A Byte() parameter (UploadToTempFolder's
''' pFileBytes) binds from its query value as Base64; a value that is not Base64 binds Nothing, as a
''' missing key does. Registered in web.config as the endpoint behaviour "smartServiceHttp".
''' Mono's host fills no RemoteEndpointMessageProperty (the caller's address that the request logs
''' read); where it is missing, it is made from the X-Real-IP header that nginx sets. Nor does it
''' give the operations the HttpContext that aspNetCompatibilityEnabled gives on IIS (ImageSave_test
''' reads the query string from it): one is made from the request for the length of the call.
''' Mono's binding unescapes the whole query before it splits it at "&" and "=", which cuts a value
''' that holds either: string and Byte() parameters are bound again from their whole value.
''' A fault that Mono's host writes itself (a query value that does not convert, an aborted call)
''' carries a code without a namespace, which it cannot write and which ends the process: the
''' fault is given as the one an operation's exception gets, and a call that was aborted or whose
''' response was already sent gets no second reply.
''' </summary>
Public Class SmartServiceHttpBehavior
    Inherits WebHttpBehavior

    Protected Overrides Function GetQueryStringConverter(ByVal operationDescription As OperationDescription) As QueryStringConverter
        Return New Base64QueryStringConverter()
    End Function

    Protected Overrides Function GetRequestDispatchFormatter(ByVal operationDescription As OperationDescription, ByVal endpoint As ServiceEndpoint) As IDispatchMessageFormatter
        Return New WholeQueryValueFormatter(MyBase.GetRequestDispatchFormatter(operationDescription, endpoint), operationDescription, GetQueryStringConverter(operationDescription))
    End Function

    Public Overrides Sub ApplyDispatchBehavior(ByVal endpoint As ServiceEndpoint, ByVal endpointDispatcher As EndpointDispatcher)
        MyBase.ApplyDispatchBehavior(endpoint, endpointDispatcher)
        endpointDispatcher.DispatchRuntime.MessageInspectors.Add(New RemoteEndpointInspector())
        endpointDispatcher.ChannelDispatcher.ErrorHandlers.Add(New FaultWriter())
    End Sub

    Private Class FaultWriter
        Implements IErrorHandler

        Public Function HandleError(ByVal [error] As Exception) As Boolean Implements IErrorHandler.HandleError
            Return TypeOf [error] Is Threading.ThreadAbortException OrElse TypeOf [error] Is HttpException   ' the call's response is gone or already sent
        End Function

        Public Sub ProvideFault(ByVal [error] As Exception, ByVal version As MessageVersion, ByRef fault As Message) Implements IErrorHandler.ProvideFault
            fault = Message.CreateMessage(version, New FaultCode("InternalServiceFault", "http://schemas.microsoft.com/net/2005/12/windowscommunicationfoundation/dispatcher"), [error].Message, New ExceptionDetail([error]), Nothing)
        End Sub
    End Class

    Private Class WholeQueryValueFormatter
        Implements IDispatchMessageFormatter

        Private ReadOnly inner As IDispatchMessageFormatter
        Private ReadOnly operation As OperationDescription
        Private ReadOnly converter As QueryStringConverter

        Public Sub New(ByVal inner As IDispatchMessageFormatter, ByVal operation As OperationDescription, ByVal converter As QueryStringConverter)
            Me.inner = inner
            Me.operation = operation
            Me.converter = converter
        End Sub

        Public Sub DeserializeRequest(ByVal message As Message, ByVal parameters() As Object) Implements IDispatchMessageFormatter.DeserializeRequest
            inner.DeserializeRequest(message, parameters)
            If message.Headers.To Is Nothing Then Return
            Dim parts As MessagePartDescriptionCollection = operation.Messages(0).Body.Parts
            For Each pair As String In message.Headers.To.Query.TrimStart("?"c).Split("&"c)
                Dim nameValue() As String = pair.Split(New Char() {"="c}, 2)
                For i As Integer = 0 To parameters.Length - 1
                    If nameValue.Length = 2 AndAlso parts(i).Name = Uri.UnescapeDataString(nameValue(0)) AndAlso (parts(i).Type Is GetType(String) OrElse parts(i).Type Is GetType(Byte())) Then
                        parameters(i) = converter.ConvertStringToValue(Uri.UnescapeDataString(nameValue(1)), parts(i).Type)
                    End If
                Next
            Next
        End Sub

        Public Function SerializeReply(ByVal messageVersion As MessageVersion, ByVal parameters() As Object, ByVal result As Object) As Message Implements IDispatchMessageFormatter.SerializeReply
            Return inner.SerializeReply(messageVersion, parameters, result)
        End Function
    End Class

    Private Class RemoteEndpointInspector
        Implements IDispatchMessageInspector

        Public Function AfterReceiveRequest(ByRef request As Message, ByVal channel As IClientChannel, ByVal instanceContext As InstanceContext) As Object Implements IDispatchMessageInspector.AfterReceiveRequest
            If Not request.Properties.ContainsKey(RemoteEndpointMessageProperty.Name) AndAlso request.Properties.ContainsKey(HttpRequestMessageProperty.Name) Then
                Dim http As HttpRequestMessageProperty = request.Properties(HttpRequestMessageProperty.Name)
                request.Properties.Add(RemoteEndpointMessageProperty.Name, New RemoteEndpointMessageProperty(If(http.Headers("X-Real-IP"), ""), 0))
            End If
            If System.Web.HttpContext.Current Is Nothing AndAlso request.Headers.To IsNot Nothing Then
                System.Web.HttpContext.Current = New System.Web.HttpContext(New System.Web.Hosting.SimpleWorkerRequest(request.Headers.To.AbsolutePath.TrimStart("/"c), request.Headers.To.Query.TrimStart("?"c), IO.TextWriter.Null))
                Return True
            End If
            Return Nothing
        End Function

        Public Sub BeforeSendReply(ByRef reply As Message, ByVal correlationState As Object) Implements IDispatchMessageInspector.BeforeSendReply
            If correlationState IsNot Nothing Then System.Web.HttpContext.Current = Nothing
        End Sub
    End Class

    Private Class Base64QueryStringConverter
        Inherits QueryStringConverter

        Public Overrides Function CanConvert(ByVal type As Type) As Boolean
            Return type Is GetType(Byte()) OrElse MyBase.CanConvert(type)
        End Function

        Public Overrides Function ConvertStringToValue(ByVal parameter As String, ByVal parameterType As Type) As Object
            If parameterType Is GetType(Byte()) Then
                Try
                    Return Convert.FromBase64String(parameter)
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            Return MyBase.ConvertStringToValue(parameter, parameterType)
        End Function
    End Class
End Class

Public Class SmartServiceHttpBehaviorElement
    Inherits BehaviorExtensionElement

    Public Overrides ReadOnly Property BehaviorType As Type
        Get
            Return GetType(SmartServiceHttpBehavior)
        End Get
    End Property

    Protected Overrides Function CreateBehavior() As Object
        Return New SmartServiceHttpBehavior()
    End Function
End Class
