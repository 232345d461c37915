''' <summary>
''' Shown at the start while no licence key is registered.
''' </summary>
Friend Class DialogLicensing
    Inherits DialogNotice

    Public Sub New()
        MyBase.New()
        Me.Name = "DialogLicensing"
        Me.Message.Text = "ライセンスが登録されていません。" & vbCrLf & vbCrLf &
            "ライセンスを登録するまで、試用モードで動作します。" & vbCrLf &
            "登録は「登録」メニューの「ユーザー情報」と「ライセンス」から行ってください。"
    End Sub
End Class
