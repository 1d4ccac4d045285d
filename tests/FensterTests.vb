Public Class FensterTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Schliessen()
    End Sub

    <Fact>
    Public Sub Start_kopiert_Sync_zeigt_Testversion_und_Schliessen_entfernt_Sync()
        File.Delete(SyncDB)
        Dim f As frm_StartOutlookUpdate = Hauptfenster(registriert:=False)
        Assert.Equal("LORVEVIK-2-Outlook", f.Text)
        Assert.True(File.Exists(SyncDB))
        Assert.Equal("TESTVERSION" & vbCrLf & "Sie können bis zu 15 Mitglieder importieren.", f.lbl_VersionAblauf.Text)
        Assert.False(f.UpdateSuchenToolStripMenuItem.Enabled)

        f.Close()
        Assert.False(File.Exists(SyncDB))
    End Sub

    <Fact>
    Public Sub Optionsregeln_und_Einstellungen_beim_naechsten_Start()
        Installieren()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        ' Ausgetretene in Verteiler -> neu erstellen -> Verteilerlisten; ohne Listen kein Neuerstellen
        f.cb_austrittInVerteiler.Checked = True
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

        f.rb_UserDefOrdner.Checked = True
        f.txt_benutzerDefOrdner.Text = "Verein"
        f.cb_AsSubfolder.Checked = False
        f.ckb_Verteilerlisten.Checked = True
        f.ckb_TelMailContact.Checked = True
        Uebertragen(f, "QQQ")

        f = Hauptfenster(neustart:=True)
        Assert.Equal({"QQQ", "Verein"}, {f.txt_Mandant.Text, f.txt_benutzerDefOrdner.Text})
        Assert.True(f.rb_UserDefOrdner.Checked And f.ckb_Verteilerlisten.Checked And f.ckb_TelMailContact.Checked)
        Assert.False(f.cb_AsSubfolder.Checked)
    End Sub

    <Fact>
    Public Sub Mandantenfeld_nimmt_nur_Buchstaben_und_Ziffern()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        Dim handler As Reflection.MethodInfo = GetType(frm_StartOutlookUpdate).GetMethod("txt_Mandant_KeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each taste As Char In {"a"c, "Z"c, "0"c, "9"c, ChrW(8)}
            Dim e As New KeyPressEventArgs(taste)
            Assert.Empty(Meldungen(Sub() handler.Invoke(f, {f.txt_Mandant, e})))
            Assert.False(e.Handled)
        Next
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
        Dim info As frm_Info = Global.SolsaLin.My.MyProject.Forms.frm_Info
        Assert.True(info.Visible)
        Assert.Equal({"SolsaLin", "Version 1.0.0.2"}, {info.lbl_Titel.Text, info.lbl_Version.Text})
    End Sub

    <Fact>
    Public Sub Hilfe_oeffnet_die_CHM_Datei_im_Betrachter()
        Dim aufruf As String = Path.GetTempFileName()
        Dim betrachter As String = Path.GetTempFileName()
        File.Delete(aufruf)
        File.WriteAllText(betrachter, "#!/bin/sh" & vbLf & "echo ""$1"" > " & aufruf & vbLf)
        Process.Start("chmod", "+x " & betrachter).WaitForExit()
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", betrachter)

        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        f.Help.PerformClick()
        Assert.True(Warten(Function() File.Exists(aufruf) AndAlso File.ReadAllText(aufruf) <> ""))
        Dim chm As String = File.ReadAllText(aufruf).Trim
        Assert.Equal(Path.Combine(Bin, "help", "lorvevik-2-outlook-help.chm"), Path.GetFullPath(chm.Replace("\", "/")))
        Assert.True(File.Exists(Path.GetFullPath(chm.Replace("\", "/"))))
    End Sub

End Class
