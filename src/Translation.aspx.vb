Imports System.Net
Imports System.Web
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Public Class Translation
    Inherits System.Web.UI.Page
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Data, Transdata and JsonData mirror the nested response shape that DoTranslate reads, data
    ''' then translations then translatedText, so the JSON can be deserialized straight into typed
    ''' objects.
    ''' </summary>
    Public Class Data
        Public Property Translations As List(Of Transdata)
    End Class
    Public Class Transdata
        Public Property TranslatedText As String
    End Class

    Public Class JsonData
        Public Property Data As Data
    End Class


    ''' <summary>
    ''' Builds the request by appending to the configured URL with "&amp;", so that setting must
    ''' already hold a query string; on any failure it writes an alert script and returns Nothing.
    ''' </summary>
    Public Function DoTranslate(ByVal InputString As String, ByVal SelectedLang As String, ByVal TargetLang As String) As String
        Try
            Dim WC As New WebClient()
            Dim result As Byte()
            Dim JsonResponse As String
            Dim URL As String = ConfigurationManager.AppSettings("TranslateApiUrl")
            URL = URL & "&source=" & SelectedLang
            URL = URL & "&target=" & TargetLang
            ' Only the input text is URL-encoded; the language codes are appended exactly as
            ' given.
            URL = URL & "&q=" & HttpUtility.UrlEncode(InputString)
            Using (WC)
                result = WC.DownloadData(URL)
                JsonResponse = System.Text.Encoding.UTF8.GetString(result)
            End Using

            Dim JsonParser As New JavaScriptSerializer()
            Dim JsonParsedResult As JsonData = JsonParser.Deserialize(Of JsonData)(JsonResponse)
            ' Only the first translation is used; an empty list or a missing data object throws
            ' and lands in the handler below.
            Return JsonParsedResult.Data.Translations(0).TranslatedText

        Catch ex As Exception
            Response.Write("<script>alert('translation failed')</script>")

        Finally

        End Try

    End Function

    Protected Sub btnTranslate_Click(sender As Object, e As EventArgs) Handles btnTranslate.Click
        Dim SelectedLang As String = "EN"
        Dim TargetLang As String = ddlTrnto.SelectedItem.Value
        ' Input that is empty or only whitespace is rejected before any request is sent.
        If txtTrnsFrm.Text.Trim = "" Then
            Response.Write("<script>alert('please enter input')</script>")
            Exit Sub
        End If
        ' If DoTranslate fails it returns Nothing, so the label is left empty beside the alert.
        lblRes.Text = (DoTranslate(txtTrnsFrm.Text, SelectedLang, TargetLang))

    End Sub
End Class
