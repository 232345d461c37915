' Stand-in for the ADO COM library (ADODB), which is not to be had here. FRegist only declares
' and creates these objects and calls none of their members.
Namespace Global.ADODB
    Public Class Connection
    End Class

    Public Class Recordset
    End Class
End Namespace
