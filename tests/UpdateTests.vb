''' <summary>
''' Update suchen und laden gegen den Update-Server-Stand-in (Port 8765, über http_proxy auch für
''' die Prüfung von www.w3.org), mit einer Versionsdatei, die der Test schreibt.
''' </summary>
Public Class UpdateTests
    Implements IDisposable

    ''' <summary>
    ''' Handle of the update server process; ServerBeenden kills it, and Dispose calls
    ''' ServerBeenden, so a server left running by a test is still stopped.
    ''' </summary>
    Private _Server As Process

    ''' <summary>
    ''' Stops the server first, then runs Schliessen, then drops the default UpdateDialog instance
    ''' so that the next test starts with a fresh dialog.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ServerBeenden()
        Schliessen()
        Global.SolsaLin.My.MyProject.Forms.UpdateDialog = Nothing
    End Sub

    Private Sub ServerStarten(ByVal version As String, Optional ByVal build As String = "http://127.0.0.1:8765/SolsaLin-Setup.exe")
        Dim ordner As String = Path.Combine(Path.GetTempPath, "solsalin-test-update")
        Directory.CreateDirectory(ordner)
        File.WriteAllText(Path.Combine(ordner, "version.txt"), version & ";" & build)
        ' Overwrite is allowed because the temp folder is reused by every test and every run.
        File.Copy(Path.Combine(Bin, "SolsaLin-Setup.exe"), Path.Combine(ordner, "SolsaLin-Setup.exe"), True)
        ' The paths are quoted so that folders containing spaces stay single arguments.
        _Server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Bin, "UpdateServer.exe") & """ """ & ordner & """ 8765") With {.UseShellExecute = False})
        Assert.True(Warten(Function() Erreichbar(8765)))
    End Sub

    Private Sub ServerBeenden()
        ' The HasExited check lets this run again after a test has already stopped the server.
        ' WaitForExit makes sure the process is gone before a later ServerStarten reuses port
        ' 8765.
        If _Server IsNot Nothing AndAlso Not _Server.HasExited Then _Server.Kill() : _Server.WaitForExit()
    End Sub

    ''' <summary>
    ''' Returns True as soon as a TCP connect succeeds and False on a SocketException; any other
    ''' exception propagates.
    ''' </summary>
    Private Shared Function Erreichbar(ByVal port As Integer) As Boolean
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As Net.Sockets.SocketException
            Return False
        End Try
    End Function

    Private Shared Function Dialog() As UpdateDialog
        ' Only a visible dialog counts; returns Nothing while none is shown.
        Return Application.OpenForms.OfType(Of UpdateDialog).FirstOrDefault(Function(d) d.Visible)
    End Function

    ' Extras > Update suchen...: frm_Update sucht; bedienen läuft, solange UpdateDialog offen ist, bis es True gibt
    Private Function Suchen(ByVal bedienen As Func(Of UpdateDialog, Boolean)) As List(Of String)
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        ' Shared by both lambdas: once set, the waiting lambda stops and bedienen is not called
        ' again.
        Dim fertig As Boolean = False
        Return Meldungen(
            Sub()
                frm_StartOutlookUpdate.IsRegist = True
                Global.SolsaLin.My.MyProject.Forms.frm_Update.Show()
                ' Ends when bedienen has finished or when frm_Update hides itself, as it does when
                ' no update is offered.
                Warten(Function() fertig OrElse Global.SolsaLin.My.MyProject.Forms.frm_Update.Visible = False, 60)
            End Sub,
            Sub()
                Dim d As UpdateDialog = Dialog()
                ' Checking fertig prevents a second bedienen call and a second Close while the
                ' closed dialog is still visible.
                If d IsNot Nothing AndAlso Not fertig AndAlso bedienen(d) Then
                    fertig = True
                    d.Close()
                End If
            End Sub)
    End Function

    <Fact>
    Public Sub Neue_Version_wird_gefunden_geladen_und_zum_Installieren_angeboten()
        ServerStarten("9.9.9.9")
        Dim version As String = Nothing
        Dim datei As String = Nothing
        Dim frei, freiBeimDialog, io As Integer
        Threading.ThreadPool.GetAvailableThreads(frei, io)
        Dim meldungen As List(Of String) = Suchen(
            Function(d)
                ' Step one: once the install button shows, record the offered version and start
                ' the download. Returning False keeps the dialog open.
                If d.InstallButton.Visible Then
                    version = d.ProgramVersionNameLabel.Text
                    Threading.ThreadPool.GetAvailableThreads(freiBeimDialog, io)
                    d.InstallButton.PerformClick()
                    Return False
                End If
                ' Step two waits for the OK button, which appears only after the download ends.
                If Not d.OKButton.Visible Then Return False
                Assert.Equal("Um das Update zu installieren muss SolsaLin beendet werden. Klicken Sie auf 'OK' um die Installation zu beginnen.", d.Label1.Text)
                Assert.Equal("100%", d.DownloadPercentageLabel.Text)
                ' Reads the private field _tempfile by name, so renaming that field breaks this
                ' test.
                datei = CStr(GetType(UpdateDialog).GetField("_tempfile", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d))
                Return True
            End Function)

        Assert.Empty(meldungen)
        Assert.Equal("SolsaLin 9.9.9.9", version)
        ' der Thread der Suche wartet nicht auf den Dialog, er ist wieder frei (sonst endet End nach OK nicht)
        Assert.True(freiBeimDialog >= frei)
        Assert.StartsWith(Path.GetTempPath, datei)
        Assert.EndsWith(".exe", datei)
        ' A byte-for-byte comparison proves that the downloaded file equals the setup the server
        ' served.
        Assert.Equal(File.ReadAllBytes(Path.Combine(Bin, "SolsaLin-Setup.exe")), File.ReadAllBytes(datei))
    End Sub

    <Fact>
    Public Sub Abgebrochener_Download_wird_gemeldet()
        ' der Build liegt auf einem Server, der annimmt und nie antwortet: der Download läuft, bis er abgebrochen wird
        ServerStarten("9.9.9.9", "http://127.0.0.1:8766/SolsaLin-Setup.exe")
        Dim stumm As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 8766)
        ' Stop runs in Finally so that port 8766 is released even when an assertion fails.
        stumm.Start()
        Try
            Dim text As String = Nothing
            Suchen(Function(d)
                       If d.InstallButton.Visible Then
                           d.InstallButton.PerformClick()
                           Assert.Equal("Abbrechen", d.Cancel_Button.Text)
                           d.Cancel_Button.PerformClick()
                           Return False
                       End If
                       ' Captured on every call, so after the loop it holds the label as it read
                       ' when OK became visible.
                       text = d.Label1.Text
                       Return d.OKButton.Visible
                   End Function)
            Assert.Equal("Der Download von SolsaLin wurde abgebrochen, bitte versuchen Sie es später erneut.", text)
        Finally
            stumm.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub Keine_neue_Version_oder_kein_Server_schliesst_die_Suche()
        ServerStarten("1.0.0.2")
        ' Returning True at once does not matter, because only the single message is expected.
        Assert.Equal({"Es wurden keine neuen Updates gefunden"}, Suchen(Function(d) True))
        Assert.True(Global.SolsaLin.My.MyProject.Forms.frm_Update.Visible = False)

        ServerBeenden()
        ' With the server stopped, the search reports the same message as when no newer version
        ' exists.
        Assert.Equal({"Es wurden keine neuen Updates gefunden"}, Suchen(Function(d) True))
    End Sub

    ' Check4UpdateManual wartet auf die Suche. Im Programm läuft es auf dem Thread des Fensters; hier im
    ' Test-Host wartete dort eine Suche nach dem Neustart des Server-Stand-ins bis zur Zeitüberschreitung
    ' (100 s), darum läuft der Aufruf auf eigenem Thread
    Private Shared Function Manuell(ByVal suche As UpdateCaller, Optional ByVal nebenbei As Action = Nothing) As List(Of String)
        Dim t As New Threading.Thread(AddressOf suche.Check4UpdateManual)
        Return Meldungen(Sub()
                             t.Start()
                             ' Waits up to 60 for the search thread to end, while Meldungen runs
                             ' nebenbei alongside.
                             Warten(Function() Not t.IsAlive, 60)
                         End Sub, nebenbei)
    End Function

    <Fact>
    Public Sub Check4UpdateManual_meldet_oder_bietet_das_Update_an()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        Dim suche As New UpdateCaller(f, Global.SolsaLin.My.MySettings.Default.UpdateURL)
        ' No server has been started in this test yet, so the manual check reports the server as
        ' unreachable.
        Assert.Equal({"Der Update-Server konnte nicht erreicht werden. Bitte versuchen Sie es später noch einmal."}, Manuell(suche))

        ServerStarten("1.0.0.1")
        Assert.Equal({"Es ist keine neue Version verfügbar."}, Manuell(suche))

        ' The same UpdateCaller is reused against a restarted server with a new version file.
        ServerBeenden()
        ServerStarten("1.0.1.0")
        Dim version As String = Nothing
        Manuell(suche, Sub()
                           Dim d As UpdateDialog = Dialog()
                           If d IsNot Nothing AndAlso version Is Nothing Then
                               version = d.ProgramVersionNameLabel.Text
                               ' version Is Nothing makes the capture happen once. BeginInvoke
                               ' queues Close on the dialog's own thread instead of closing it
                               ' from this callback.
                               d.BeginInvoke(New MethodInvoker(AddressOf d.Close))
                           End If
                       End Sub)
        Assert.Equal("SolsaLin 1.0.1.0", version)
    End Sub

End Class
