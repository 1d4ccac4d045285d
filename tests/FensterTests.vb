Public Class FensterTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Schliessen()
    End Sub

    <Fact>
    Public Sub Start_kopiert_Sync_zeigt_Testversion_und_Schliessen_entfernt_Sync()
        ' Deleting SyncDB first makes the check after Hauptfenster prove that opening the window
        ' creates the file, rather than finding one left over from an earlier test.
        File.Delete(SyncDB)
        Dim f As frm_StartOutlookUpdate = Hauptfenster(registriert:=False)
        Assert.Equal("LORVEVIK-2-Outlook", f.Text)
        Assert.True(File.Exists(SyncDB))
        Assert.Equal("TESTVERSION" & vbCrLf & "Sie können bis zu 15 Mitglieder importieren.", f.lbl_VersionAblauf.Text)
        Assert.False(f.UpdateSuchenToolStripMenuItem.Enabled)

        ' Sync.icx exists only while the window is open, so closing the form must remove it again.
        f.Close()
        Assert.False(File.Exists(SyncDB))
    End Sub

    <Fact>
    Public Sub Optionsregeln_und_Einstellungen_beim_naechsten_Start()
        Installieren()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        ' Ausgetretene in Verteiler -> neu erstellen -> Verteilerlisten; ohne Listen kein Neuerstellen
        f.cb_austrittInVerteiler.Checked = True
        ' Checking cb_austrittInVerteiler also checks both list options, but the rule only runs
        ' one way: clearing ckb_Verteilerlisten also clears ckb_neuVerteiler.
        Assert.True(f.ckb_neuVerteiler.Checked And f.ckb_Verteilerlisten.Checked)
        f.ckb_Verteilerlisten.Checked = False
        Assert.False(f.ckb_neuVerteiler.Checked)
        ' eigener Ordner zeigt Name und Unterordner-Wahl, der Standard-Ordner verbirgt sie wieder
        Dim hoehe As Integer = f.gb_KontaktOrdner.Height
        f.rb_UserDefOrdner.Checked = True
        Assert.True(f.txt_benutzerDefOrdner.Visible And f.cb_AsSubfolder.Visible)
        f.rb_StandartKOrdner.Checked = True
        Assert.False(f.txt_benutzerDefOrdner.Visible Or f.cb_AsSubfolder.Visible)
        Assert.Equal(hoehe, f.gb_KontaktOrdner.Height)

        ' die Einstellungen speichert das Programm selbst, als eigener Prozess unter seiner eigenen Konfiguration,
        ' bei der Übertragung; nach dem nächsten Start überträgt es ohne Eingabe mit dem, was es wiederhergestellt hat
        Dim gespeichert As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SolsaLin")
        ' Removing the saved settings makes the first external run start from defaults, so
        ' anything the second run uses must have been saved by the first.
        If Directory.Exists(gespeichert) Then Directory.Delete(gespeichert, True)
        Dim eingaben As New List(Of String)
        ' klick takes the centre of a control, or of a sub-rectangle such as a tab header, maps it
        ' through screen coordinates to form coordinates and records a click. The window id stays
        ' as the {0} placeholder and is filled in for each process. For example, a 100x20 client
        ' area gives the centre (50,10) before mapping.
        Dim klick = Sub(c As Control, bereich As Rectangle)
                        If bereich.IsEmpty Then bereich = c.ClientRectangle
                        Dim p As Point = f.PointToClient(c.PointToScreen(New Point(bereich.X + bereich.Width \ 2, bereich.Y + bereich.Height \ 2)))
                        eingaben.Add("mousemove --window {0} " & p.X & " " & p.Y & " click 1 sleep 0.3")
                    End Sub
        klick(f.txt_Mandant, Nothing) : eingaben.Add("type ABC")
        klick(f.rb_UserDefOrdner, Nothing)
        klick(f.txt_benutzerDefOrdner, Nothing) : eingaben.Add("key ctrl+a type Verein")
        ' The recorded sequence clicks tab header 1 before its check boxes and tab header 0 before
        ' the update button, the same order a user would need.
        f.myTabControl.SelectedIndex = 1
        klick(f.myTabControl, f.myTabControl.GetTabRect(1))
        klick(f.ckb_Verteilerlisten, Nothing)
        klick(f.ckb_TelMailContact, Nothing)
        klick(f.myTabControl, f.myTabControl.GetTabRect(0))
        ' starten is the index of the update-button click, so the second run replays only that
        ' click and must rely on the restored settings.
        Dim starten As Integer = eingaben.Count
        klick(f.btn_Update, Nothing)
        ' The in-process form has the same title, and EndetNach takes the first window xdotool
        ' finds, so the form is closed before any external process starts.
        Schliessen()
        ' The replay fills in the window id, waits for the "Import erfolgreich" dialog, confirms
        ' it with Return and then quits through the File menu, so that EndetNach can see the
        ' process exit.
        Dim uebertragen = Sub(fenster As String, von As Integer)
                              For Each eingabe As String In eingaben.Skip(von)
                                  ProzessTests.Xdotool(String.Format(eingabe, fenster))
                              Next
                              ProzessTests.Xdotool("windowfocus " & ProzessTests.Xdotool("search --sync --name ""^Import erfolgreich$""") & " key Return")
                              ProzessTests.DateiBeenden(fenster)
                          End Sub
        Dim programm As String = Path.Combine(Bin, "SolsaLin.exe")
        Assert.True(ProzessTests.EndetNach(programm, "LORVEVIK-2-Outlook", Sub(fenster) uebertragen(fenster, 0)))
        ' Deleting the Outlook file means the checks below see only what the second run wrote.
        File.Delete(Environment.GetEnvironmentVariable("OUTLOOK_STANDIN"))
        Assert.True(ProzessTests.EndetNach(programm, "LORVEVIK-2-Outlook", Sub(fenster) uebertragen(fenster, starten)))

        ' Mandant ABC, eigener Ordner "Verein" neben Kontakte, Verteilerlisten, Kontakte nur mit Telefon oder Email
        Dim ordner As Outlook.MAPIFolder = Kontakte().Parent.Folders.Item("Verein")
        ' The default contacts folder stays empty because "Verein" was created beside it. Member
        ' 1004 has only an email address, and 1006 is left out because ckb_TelMailContact was
        ' restored.
        Assert.Empty(KontakteIn(Kontakte()))
        Assert.NotNull(Kontakt(ordner, 1004))
        Assert.Null(Kontakt(ordner, 1006))
        Assert.NotEmpty(Verteiler("LORVEVIK Fußball"))
    End Sub

    <Fact>
    Public Sub Mandantenfeld_nimmt_nur_Buchstaben_und_Ziffern()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        ' The handler is not public, so it is taken by reflection and called with txt_Mandant as
        ' sender, without using the keyboard.
        Dim handler As Reflection.MethodInfo = GetType(frm_StartOutlookUpdate).GetMethod("txt_Mandant_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' Letters, digits and backspace (ChrW(8)) raise no message and leave Handled False, so the
        ' character is kept.
        For Each taste As Char In {"a"c, "Z"c, "0"c, "9"c, ChrW(8)}
            Dim e As New KeyPressEventArgs(taste)
            Assert.Empty(Meldungen(Sub() handler.Invoke(f, {f.txt_Mandant, e})))
            Assert.False(e.Handled)
        Next
        ' Each rejected character raises exactly one message and sets Handled, which drops the
        ' key.
        For Each taste As Char In {"#"c, " "c, "ä"c, "-"c}
            Dim e As New KeyPressEventArgs(taste)
            Assert.StartsWith("Zulässige Eingaben im für den Mandanten sind,", Meldungen(Sub() handler.Invoke(f, {f.txt_Mandant, e})).Single)
            Assert.True(e.Handled)
        Next
    End Sub

    <Fact>
    Public Sub Info_zeigt_Titel_und_Version()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        f.InfoToolStripMenuItem.PerformClick()
        ' This is the My.Forms default instance, the same one the menu item shows.
        Dim info As frm_Info = Global.SolsaLin.My.MyProject.Forms.frm_Info
        Assert.True(info.Visible)
        Assert.Equal({"SolsaLin", "Version 1.0.0.2"}, {info.lbl_Titel.Text, info.lbl_Version.Text})
    End Sub

    <Fact>
    Public Sub Hilfe_oeffnet_die_CHM_Datei_im_Betrachter()
        ' The temporary viewer is a shell script that writes its first argument to aufruf. aufruf
        ' is deleted first, so its appearance shows the script ran.
        Dim aufruf As String = Path.GetTempFileName()
        Dim betrachter As String = Path.GetTempFileName()
        File.Delete(aufruf)
        File.WriteAllText(betrachter, "#!/bin/sh" & vbLf & "echo ""$1"" > " & aufruf & vbLf)
        Process.Start("chmod", "+x " & betrachter).WaitForExit()
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", betrachter)

        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        f.Help.PerformClick()
        ' Warten keeps the message loop running for up to 20 seconds until the script has written
        ' a non-empty path.
        Assert.True(Warten(Function() File.Exists(aufruf) AndAlso File.ReadAllText(aufruf) <> ""))
        Dim chm As String = File.ReadAllText(aufruf).Trim
        ' The path may contain backslashes, so they are turned into slashes before the full path
        ' is compared with help/lorvevik-2-outlook-help.chm under Bin.
        Assert.Equal(Path.Combine(Bin, "help", "lorvevik-2-outlook-help.chm"), Path.GetFullPath(chm.Replace("\", "/")))
        Assert.True(File.Exists(Path.GetFullPath(chm.Replace("\", "/"))))
    End Sub

End Class
