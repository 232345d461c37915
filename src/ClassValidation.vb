' Reports whether a string, or an object's ToString text, parses as a Double in the current
' culture.
Option Explicit On 
Option Strict On

Public Class ClassValidation
    Public Shared Function IsNumeric(ByVal stTarget As String) As Boolean
        ' NumberStyles.Any also accepts currency symbols, thousands separators and exponents, so
        ' "$1,234" counts as numeric.
        Return Double.TryParse(stTarget, System.Globalization.NumberStyles.Any, Nothing, 0)
    End Function
    Public Shared Function IsNumeric(ByVal oTarget As Object) As Boolean
        Return IsNumeric(oTarget.ToString)
    End Function
End Class
