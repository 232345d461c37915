' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not
' to be had here: only the members this program calls.
Namespace Global.Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>
    ''' A string of a fixed length, filled with spaces.
    ''' </summary>
    Public Class FixedLengthString
        Public Value As String

        Public Sub New(ByVal length As Integer)
            Value = New String(" "c, length)
        End Sub
    End Class

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Public Module Support
        ' 15 twips a pixel at 96 dpi.
        Public Function PixelsToTwipsX(ByVal x As Double) As Double
            Return x * 15
        End Function

        Public Function PixelsToTwipsY(ByVal y As Double) As Double
            Return y * 15
        End Function

        Public Function Format(ByVal expression As Object) As String
            Return Strings.Format(expression)
        End Function
    End Module
End Namespace
