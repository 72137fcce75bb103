Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Configuration
Imports System.ServiceModel.Description
Imports System.ServiceModel.Dispatcher

''' <summary>
''' The webHttp endpoint behaviour of SmartService with one addition: a Byte() parameter
''' (UploadToTempFolder's pFileBytes) binds from its query value as Base64; a value that is not
''' Base64 binds Nothing, as a missing key does (a fault raised while binding would end Mono's
''' host process). Registered in web.config as the endpoint behaviour "smartServiceHttp".
''' Mono's host fills no RemoteEndpointMessageProperty (the caller's address that the request logs
''' read); where it is missing, it is made from the X-Real-IP header that nginx sets. Nor does it
''' give the operations the HttpContext that aspNetCompatibilityEnabled gives on IIS (ImageSave_test
''' reads the query string from it): one is made from the request for the length of the call.
''' </summary>
Public Class SmartServiceHttpBehavior
    Inherits WebHttpBehavior

    Protected Overrides Function GetQueryStringConverter(ByVal operationDescription As OperationDescription) As QueryStringConverter
        Return New Base64QueryStringConverter()
    End Function

    Public Overrides Sub ApplyDispatchBehavior(ByVal endpoint As ServiceEndpoint, ByVal endpointDispatcher As EndpointDispatcher)
        MyBase.ApplyDispatchBehavior(endpoint, endpointDispatcher)
        endpointDispatcher.DispatchRuntime.MessageInspectors.Add(New RemoteEndpointInspector())
    End Sub

    Private Class RemoteEndpointInspector
        Implements IDispatchMessageInspector

        Public Function AfterReceiveRequest(ByRef request As Message, ByVal channel As IClientChannel, ByVal instanceContext As InstanceContext) As Object Implements IDispatchMessageInspector.AfterReceiveRequest
            If Not request.Properties.ContainsKey(RemoteEndpointMessageProperty.Name) AndAlso request.Properties.ContainsKey(HttpRequestMessageProperty.Name) Then
                Dim http As HttpRequestMessageProperty = request.Properties(HttpRequestMessageProperty.Name)
                request.Properties.Add(RemoteEndpointMessageProperty.Name, New RemoteEndpointMessageProperty(If(http.Headers("X-Real-IP"), ""), 0))
            End If
            If System.Web.HttpContext.Current Is Nothing AndAlso request.Headers.To IsNot Nothing Then
                System.Web.HttpContext.Current = New System.Web.HttpContext(New System.Web.HttpRequest("", request.Headers.To.GetLeftPart(UriPartial.Path), request.Headers.To.Query.TrimStart("?"c)), New System.Web.HttpResponse(IO.TextWriter.Null))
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
                    Return Convert.FromBase64String(parameter.PadRight(((parameter.Length + 3) \ 4) * 4, "="c))   ' Mono's WCF cuts a query value at its first "="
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
