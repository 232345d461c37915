''' <summary>
''' The login name and the machine name, which the LicenseNote rows are kept under.
''' </summary>
Public Class ClassNetwork
    Public Shared Function getUserName() As String
        Return System.Environment.UserName
    End Function

    Public Shared Function getComputerName() As String
        Return System.Environment.MachineName
    End Function
End Class
