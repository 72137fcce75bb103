' Stand-in for Microsoft.ReportViewer.WebForms.dll (the ReportViewer control for SQL Server Reporting
' Services). Only what GetData.21.vb uses, plus the credentials interface its MyReportServerCredentials
' implements. No report server exists here: ServerReport.Render throws instead of returning a report.
Imports System.Net
Imports System.Security.Principal

Namespace Microsoft.Reporting.WebForms

    Public Enum ProcessingMode
        Local = 0
        Remote = 1
    End Enum

    Public Interface IReportServerCredentials
        ReadOnly Property ImpersonationUser As WindowsIdentity
        ReadOnly Property NetworkCredentials As ICredentials
        Function GetFormsCredentials(ByRef authCookie As Cookie, ByRef userName As String,
                                     ByRef password As String, ByRef authority As String) As Boolean
    End Interface

    Public Class ReportParameter
        Public Sub New(ByVal name As String, ByVal value As String)
            Me.Name = name
            Me.Value = value
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Value As String
    End Class

    ' Only used as the element type of Render's warnings array.
    Public Class Warning
    End Class

    Public Class ReportViewer
        Public Property ProcessingMode As ProcessingMode = ProcessingMode.Local
        Public ReadOnly Property ServerReport As New ServerReport()
    End Class

    Public Class ServerReport
        Private ReadOnly parameters As New List(Of ReportParameter)

        Public Property ReportServerCredentials As IReportServerCredentials
        Public Property ReportServerUrl As Uri
        Public Property ReportPath As String = ""

        Public Sub SetParameters(ByVal parameters As IEnumerable(Of ReportParameter))
            If parameters Is Nothing Then Throw New ArgumentNullException(NameOf(parameters))
            Me.parameters.AddRange(parameters)
        End Sub

        Public Function Render(ByVal format As String, ByVal deviceInfo As String,
                               ByRef mimeType As String, ByRef encoding As String,
                               ByRef fileNameExtension As String, ByRef streams As String(),
                               ByRef warnings As Warning()) As Byte()
            Throw New NotSupportedException(String.Format(
                "Report server not available in this environment: cannot render report '{0}' from {1} as {2}.",
                ReportPath, If(ReportServerUrl Is Nothing, "(no server URL)", ReportServerUrl.ToString()), format))
        End Function
    End Class

End Namespace
