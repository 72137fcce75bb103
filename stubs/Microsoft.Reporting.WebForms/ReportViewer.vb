' Stand-in for Microsoft.ReportViewer.WebForms.dll (the ReportViewer control for SQL Server Reporting
' Services). Only what GetData.DepositSlips.vb uses, plus the credentials interface its MyReportServerCredentials
' implements. No report server exists here: ServerReport.Render renders plainly, as an Excel (XML
' Spreadsheet 2003) workbook with one sheet named after the report that lists its path and parameters.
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

        ''' <summary>
        ''' Parameters are appended on each call, so a repeated name adds another row; the real
        ''' ServerReport sets that parameter's value instead.
        ''' </summary>
        Public Sub SetParameters(ByVal parameters As IEnumerable(Of ReportParameter))
            If parameters Is Nothing Then Throw New ArgumentNullException(NameOf(parameters))
            Me.parameters.AddRange(parameters)
        End Sub

        ''' <summary>
        ''' deviceInfo, ReportServerUrl and the credentials are ignored here, whereas the real
        ''' ServerReport sends them with its request to the report server.
        ''' </summary>
        Public Function Render(ByVal format As String, ByVal deviceInfo As String,
                               ByRef mimeType As String, ByRef encoding As String,
                               ByRef fileNameExtension As String, ByRef streams As String(),
                               ByRef warnings As Warning()) As Byte()
            If Not String.Equals(format, "Excel", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("Only the Excel rendering is made here, not " & format & ".")
            End If
            Dim rows = {New String() {"Report", ReportPath}}.Concat(parameters.Select(Function(p) New String() {p.Name, p.Value}))
            Dim name As String = ReportPath.Split("/"c).Last()
            Dim xml As New XElement(Ss + "Workbook", New XAttribute(XNamespace.Xmlns + "ss", Ss.NamespaceName),
                New XElement(Ss + "Worksheet", New XAttribute(Ss + "Name", name.Substring(0, Math.Min(31, name.Length))),
                    New XElement(Ss + "Table", rows.Select(Function(r) New XElement(Ss + "Row",
                        r.Select(Function(v) New XElement(Ss + "Cell", New XElement(Ss + "Data", New XAttribute(Ss + "Type", "String"), v))))))))
            mimeType = "application/vnd.ms-excel"
            encoding = "utf-8"
            fileNameExtension = "xls"
            streams = New String() {}
            warnings = New Warning() {}
            Return System.Text.Encoding.UTF8.GetBytes("<?xml version=""1.0""?>" & xml.ToString())
        End Function

        Private Shared ReadOnly Ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
    End Class

End Namespace
