' Reports the current Windows identity's account name and whether that identity belongs to the
' group named "Administrators".
Imports System.Security.Principal

Public Class ComputerUser

    Public Shared ReadOnly Property Name() As String
        Get
            Return WindowsIdentity.GetCurrent().Name
        End Get
    End Property

    Public Shared ReadOnly Property IsAdministrator() As Boolean
        Get
            ' A new principal is built from the current identity on each read, so the result is
            ' never cached.
            Return New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole("Administrators")
        End Get
    End Property
End Class
