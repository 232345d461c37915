''' <summary>
''' Shown at the start while the trial runs: the days left and the limit date.
''' </summary>
Friend Class DialogTrial
    Inherits DialogNotice

    Public Sub New()
        MyBase.New()
        Me.Name = "DialogTrial"
    End Sub

    Private Sub DialogTrial_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Trial As Date = ClassRegistry.getTrialLimitValue()
        ' Part of a day left counts as a day, so the first start after the trial began shows 30.
        Me.Message.Text = "試用モードで動作しています。" & vbCrLf & vbCrLf &
            "試用期間の残りは " & Math.Ceiling(Trial.Subtract(Now).TotalDays) & " 日です。" & vbCrLf &
            "試用期限：" & Trial.ToString("yyyy/MM/dd HH:mm")
    End Sub
End Class
