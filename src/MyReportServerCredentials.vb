Imports System.Net
Imports System.Security.Principal
Imports Microsoft.Reporting.WebForms

''' <summary>
''' Credentials the deposit-slip reports present to the report server: the process's own
''' network credentials, no impersonation and no forms login.
''' </summary>
Public Class MyReportServerCredentials
    Implements IReportServerCredentials

    Public ReadOnly Property ImpersonationUser As WindowsIdentity Implements IReportServerCredentials.ImpersonationUser
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property NetworkCredentials As ICredentials Implements IReportServerCredentials.NetworkCredentials
        Get
            Return CredentialCache.DefaultNetworkCredentials
        End Get
    End Property

    Public Function GetFormsCredentials(ByRef authCookie As Cookie, ByRef userName As String, ByRef password As String, ByRef authority As String) As Boolean Implements IReportServerCredentials.GetFormsCredentials
        authCookie = Nothing
        userName = Nothing
        password = Nothing
        authority = Nothing
        Return False
    End Function

End Class
