''' <summary>
''' Was das Programm mit End beendet, läuft als eigener Prozess; xdotool bedient sein Fenster unter Xvfb.
''' </summary>
Public Class ProzessTests

    Friend Shared Function Xdotool(ByVal argumente As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("timeout", "30 xdotool " & argumente) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim ausgabe As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return ausgabe.Trim
    End Function

    ' startet exe und wartet auf ein Fenster mit dem Titel; Ergebnis: ob der Prozess nach bedienen endet
    Friend Shared Function EndetNach(ByVal exe As String, ByVal titel As String, ByVal bedienen As Action(Of String)) As Boolean
        Using p As Process = Process.Start(New ProcessStartInfo("mono", """" & exe & """") With {.UseShellExecute = False})
            Try
                Dim fenster As String = Xdotool("search --sync --name ""^" & titel & "$""").Split(CChar(vbLf))(0)
                Threading.Thread.Sleep(1000)
                bedienen(fenster)
                Return p.WaitForExit(20000)
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Function

    <Fact>
    Public Sub Start_ohne_Leersync_meldet_und_endet()
        Dim ordner As String = Path.Combine(Path.GetTempPath, "solsalin-ohne-leersync")
        Directory.CreateDirectory(ordner)
        For Each datei As String In {"SolsaLin.exe", "SolsaLin.exe.config", "Microsoft.Office.Interop.Outlook.dll", "Mono.Data.Sqlite.dll"}
            File.Copy(Path.Combine(Bin, datei), Path.Combine(ordner, datei), True)
        Next
        ' die Meldung "Die Datei ...Leersync.icx konnte nicht gefunden werden." heißt "Abbruch"
        Assert.True(EndetNach(Path.Combine(ordner, "SolsaLin.exe"), "Abbruch", Sub(fenster) Xdotool("windowfocus " & fenster & " key Return")))
    End Sub

    <Fact>
    Public Sub Datei_Beenden_beendet_das_Programm()
        Assert.True(EndetNach(Path.Combine(Bin, "SolsaLin.exe"), "LORVEVIK-2-Outlook", AddressOf DateiBeenden))
    End Sub

    Friend Shared Sub DateiBeenden(ByVal fenster As String)
        Xdotool("mousemove --window " & fenster & " 37 14 click 1")
        Threading.Thread.Sleep(500)
        Xdotool("mousemove --window " & fenster & " 40 38 click 1")
    End Sub

End Class
