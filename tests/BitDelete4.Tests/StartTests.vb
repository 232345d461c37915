<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The start (FMailDel_Load) and the licence state it reads back.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' Slot 1 is saved as disabled, so only the enabled rule may reach the combo box. From the
    ''' stored position string, the last four numbers become left, top, width and height, and the
    ''' same string must be written back when the form closes.
    ''' </summary>
    <Fact>
    Public Sub StartListsEnabledRulesAndRestoresWindow()
        UI.Run(Sub()
                   ResetState()
                   SaveRule(0, "enabled rule")
                   SaveRule(1, "disabled rule", enabled:="0")
                   ClassRegistry.setWindowPos("0,30,40,900,600")
                   ' A settings file in the VirtualStore folder of an earlier install must be
                   ' copied to regFileName when that file is missing. The file is deleted first,
                   ' so the start has to do the copy.
                   Dim earlierVersion As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/AppData/Local/VirtualStore/Program Files/BitDelete4"
                   IO.Directory.CreateDirectory(earlierVersion)
                   IO.File.WriteAllText(earlierVersion & "/bdReg.nbs", "earlier version")
                   IO.File.Delete(regFileName)
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Assert.Equal("earlier version", IO.File.ReadAllText(regFileName))
                       Assert.Equal({"enabled rule"}, MainForm.SelectRule.Items.Cast(Of String))
                       Assert.Equal(New Drawing.Rectangle(30, 40, 900, 600), MainForm.Bounds)
                       ' With no licence and no trial state set, the licensing dialog is the only
                       ' one shown.
                       Assert.Equal({"DialogLicensing"}, answerer.Seen)
                       MainForm.Close()
                   End Using
                   Assert.Equal("0,30,40,900,600", ClassRegistry.getWindowPos())
               End Sub)
    End Sub

    ''' <summary>
    ''' With state 1, setTrialLimitValue returns 0 for a newly set limit, and the trial dialog must
    ''' then report 30 days left. The start shows the licensing dialog and then the trial dialog,
    ''' and the File menu stays on.
    ''' </summary>
    <Fact>
    Public Sub TrialRunningShowsDaysLeft()
        UI.Run(Sub()
                   ResetState()
                   ClassRegistry.setStateValue(1)
                   Assert.Equal(0, ClassRegistry.setTrialLimitValue())
                   Using answerer As New DialogAnswerer
                       Dim trial As New DialogTrial
                       trial.Show()
                       Assert.Contains("残りは 30 日", trial.Message.Text)
                       trial.Close()
                       MainForm.Show()
                       Assert.Equal({"DialogLicensing", "DialogTrial"}, answerer.Seen)
                       Assert.True(MainForm.mnuFile.Enabled)
                       MainForm.Close()
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' Moving the limit to yesterday makes the start show the trial-end dialog after the licensing
    ''' dialog, and turn off the File and connect menus and the toolbar.
    ''' </summary>
    <Fact>
    Public Sub ExpiredTrialDisablesMenus()
        UI.Run(Sub()
                   ResetState()
                   ClassRegistry.setStateValue(1)
                   ClassRegistry.setTrialLimitValue()
                   ClassRegistry.setTrialLimitYesterday()
                   Using answerer As New DialogAnswerer
                       MainForm.Show()
                       Assert.Equal({"DialogLicensing", "DialogTrialEnd"}, answerer.Seen)
                       Assert.False(MainForm.mnuFile.Enabled)
                       Assert.False(MainForm.mnuConnect.Enabled)
                       Assert.False(MainForm.ToolStrip1.Enabled)
                       MainForm.Close()
                   End Using
               End Sub)
    End Sub

    ''' <summary>
    ''' Before any limit is set, the getter gives 1900/01/01. The first set returns 0 and stores a
    ''' limit thirty days on; get4254Value must then be 1. A second set returns 1 and keeps the same
    ''' limit. A stored value that is not a date makes the getter give 1900/01/01 again.
    ''' </summary>
    <Fact>
    Public Sub TrialLimitIsSetOnceThirtyDaysOn()
        UI.Run(Sub()
                   ResetState()
                   Assert.Equal(CDate("1900/01/01"), ClassRegistry.getTrialLimitValue())
                   Assert.Equal(0, ClassRegistry.setTrialLimitValue())
                   Dim limit As Date = ClassRegistry.getTrialLimitValue()
                   Assert.InRange(limit, Now.AddDays(30).AddMinutes(-1), Now.AddDays(30))
                   Assert.Equal(1, ClassRegistry.get4254Value())
                   Assert.Equal(1, ClassRegistry.setTrialLimitValue())
                   Assert.Equal(limit, ClassRegistry.getTrialLimitValue())
                   Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Pelvolor\BitDelete4").SetValue("TrialLimit", "not a date")
                   Assert.Equal(CDate("1900/01/01"), ClassRegistry.getTrialLimitValue())
               End Sub)
    End Sub

End Class
