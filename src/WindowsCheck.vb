''' <summary>
''' The operating system's name; FMailDel_Load looks for "Server" in it.
''' </summary>
Public Class WindowsCheck
    Public Shared Function WindowsVesionCheck() As String
        Return My.Computer.Info.OSFullName
    End Function
End Class
