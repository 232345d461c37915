''' <summary>
''' Shown at the start once the trial is over; the caller then disables the menus.
''' </summary>
Friend Class DialogTrialEnd
    Inherits DialogNotice

    Public Sub New()
        MyBase.New()
        Me.Name = "DialogTrialEnd"
        Me.Message.Text = "試用期間が終了しました。" & vbCrLf & vbCrLf &
            "引き続きご利用いただくには、ライセンスの登録が必要です。"
    End Sub
End Class
