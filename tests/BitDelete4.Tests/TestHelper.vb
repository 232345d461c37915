''' <summary>
''' What the tests share. Every test body runs on one thread of its own through UI.Run, as the
''' program runs on its one UI thread: the forms' default instances and FMailDel's single-start
''' mutex belong to the thread that made them.
''' </summary>
Friend Module UI
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private UiThread As System.Threading.Thread

    Sub Run(ByVal body As Action)
        If UiThread Is Nothing Then
            UiThread = New System.Threading.Thread(Sub()
                                                       For Each item As Action In Work.GetConsumingEnumerable()
                                                           item()
                                                       Next
                                                   End Sub) With {.IsBackground = True}
            UiThread.SetApartmentState(System.Threading.ApartmentState.STA)
            UiThread.Start()
        End If
        Dim failure As Exception = Nothing
        Using done As New System.Threading.ManualResetEventSlim
            Work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             done.Set()
                         End Try
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>
    ''' A new user: no registry values, the two databases fresh from the build, nothing
    ''' registered, every rule slot empty and no form open.
    ''' </summary>
    Sub ResetState()
        For Each form As Form In Application.OpenForms.Cast(Of Form).ToList
            form.Close()
        Next
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Pelvolor\BitDelete4", False)
        strAppDataPath = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "/Pelvolor/BitDelete4"
        System.IO.Directory.CreateDirectory(strAppDataPath)
        regFileName = strAppDataPath & "/bdReg.nbs"
        eventLogFileName = strAppDataPath & "/bdLog.nbs"
        System.IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "/bdReg.nbs", regFileName, True)
        System.IO.File.Copy(AppDomain.CurrentDomain.BaseDirectory & "/bdLog.nbs", eventLogFileName, True)
        ModeFlag = 0
        RegUserName = ""
        RegGroupName = ""
        RegCodeNumber = ""
        StopFlag = 0
        ClassRegistry.getRegistryValue()
    End Sub

    Function MainForm() As FMailDel
        Return Global.BitDelete4.My.MyProject.Forms.FMailDel
    End Function

    ''' <summary>
    ''' Writes a rule into slot n as the rule dialog stores it (check boxes as "1" or "0").
    ''' </summary>
    Sub SaveRule(ByVal n As Short, ByVal name As String, Optional ByVal portNumber As String = "1110", Optional ByVal enabled As String = "1")
        RuleID(n) = CShort(n + 1)
        Validity(n) = enabled
        SettingName(n) = name
        Server(n) = "localhost"
        Account(n) = "bitdelete"
        Passwd(n) = "secret"
        Port(n) = portNumber
        SslCon(n) = If(portNumber = "995", "1", "0")
        ClassRegistry.setRegistryValue()
    End Sub
End Module

''' <summary>
''' Answers every modal dialog and message box while it is in use, as a user pressing its first
''' button (OK or Yes) would, and keeps what each said: a message box's text, else the form's name.
''' </summary>
Friend Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private WithEvents Clock As New Timer With {.Interval = 100, .Enabled = True}

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        For Each form As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso f.Visible).ToList
            Dim field As Reflection.FieldInfo = form.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            If field Is Nothing Then
                Seen.Add(form.Name)
                If form.AcceptButton IsNot Nothing Then form.AcceptButton.PerformClick() Else form.Close()
            Else
                Seen.Add(CStr(field.GetValue(form)))
                form.Controls.OfType(Of Button).OrderBy(Function(b) b.Left).First.PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Dispose()
    End Sub
End Class

''' <summary>
''' A POP3 server of one session on 127.0.0.1, for the failures dovecot does not give: it greets,
''' sends for each command line the reply that answer gives, and ends the session when the client
''' does or after a reply that stops in the middle of a line.
''' </summary>
Friend Class ScriptedPop3
    Public Const Port As String = "1112"

    Public Shared Sub Serve(ByVal answer As Func(Of String, String))
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, CInt(Port))
        listener.Server.SetSocketOption(Net.Sockets.SocketOptionLevel.Socket, Net.Sockets.SocketOptionName.ReuseAddress, True)
        listener.Start()
        Dim session As New Threading.Thread(Sub()
                                                Using client As Net.Sockets.TcpClient = listener.AcceptTcpClient(), reader As New IO.StreamReader(client.GetStream)
                                                    listener.Stop()
                                                    Dim reply As String = "+OK ready" & vbCrLf
                                                    Dim command As String = ""
                                                    Do While command IsNot Nothing
                                                        Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(reply)
                                                        client.GetStream.Write(bytes, 0, bytes.Length)
                                                        If Not reply.EndsWith(vbCrLf) Then Exit Do
                                                        command = reader.ReadLine()
                                                        If command IsNot Nothing Then reply = answer(command)
                                                    Loop
                                                End Using
                                            End Sub) With {.IsBackground = True}
        session.Start()
    End Sub
End Class
