''' <summary>
''' その他 → バージョン情報: the product title and version.
''' </summary>
Friend Class AboutVersion
    Inherits DialogNotice

    Public Sub New()
        MyBase.New()
        Me.Name = "AboutVersion"
        Me.Message.Text = My.Application.Info.Title & vbCrLf & vbCrLf &
            "バージョン " & My.Application.Info.Version.ToString
    End Sub
End Class
