Public Class UebertragungTests
    Implements IDisposable

    Public Sub New()
        Installieren()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Schliessen()
    End Sub

    <Fact>
    Public Sub Uebertragung_schreibt_Mitglieder_mit_Abteilungen_nach_Outlook()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()

        ' Uebertragen returns every message text, so comparing with a one-element array also
        ' proves that no other dialog appeared.
        Assert.Equal({"Es wurden 17 Mitglieder importiert"}, Uebertragen(f, "ABC"))

        Dim ordner As Outlook.MAPIFolder = Kontakte()
        Assert.Equal(17, KontakteIn(ordner).Count)
        Dim max As Outlook.ContactItem = Kontakt(ordner, 1001)
        Assert.Equal("Max Mustermann", max.FullName)
        Assert.Equal("Hauptstraße 1" & vbCrLf & "12345 Musterstadt", max.HomeAddress)
        Assert.Equal({"0123 4567", "0123 9999", "0123 4568", "0171 1111111", "max@example.org", "www.mustermann.example"},
                     {max.HomeTelephoneNumber, max.BusinessTelephoneNumber, max.OtherTelephoneNumber, max.MobileTelephoneNumber, max.Email1Address, max.BusinessHomePage})
        ' The categories are "LORVEVIK Verein" plus the Mandant prefix and each department name.
        ' Member 1001 belongs to departments 01 and 02.
        Assert.Equal("LORVEVIK Verein;ABC Fußball;ABC Jugendabteilung", max.Categories)
        ' ausgetreten: kein Kontakt
        Assert.Null(Kontakt(ordner, 1005))

        ' die Arbeitsdatenbank: Abteilungen (Nummer 02 umbenannt, Block hinter 4C 80 übersprungen), Mitglieder, Zuordnung
        Assert.Equal({"01|Fußball", "02|Jugendabteilung", "03|Turnen"}, Abfrage("SELECT Abt_Nr, Abteilung FROM tbl_N_Abteilung ORDER BY Abt_Nr"))
        ' Member 1001 has no exit, and its Austritt column holds 31.12.1899.
        Assert.Equal({"1001|1|Max|Mustermann|Hauptstraße 1|12345|Musterstadt|01.02.1980|0123 4567|0123 9999|0123 4568|0171 1111111|max@example.org|www.mustermann.example|31.12.1899"},
                     Abfrage("SELECT Mitgliedsnummer, ID_Anrede, Vorname, Nachname, Strasse, PLZ, Ort, Geburtsdatum, Telefon_Privat, Telefon_Dienstlich, Fax, Handy_1, Email, Homepage, Austritt FROM tbl_Mitglied WHERE Mitgliedsnummer = 1001"))
        ' Going through tbl_In_Abteilung gives the same two departments as the contact's
        ' categories.
        Assert.Equal({"Fußball", "Jugendabteilung"}, Abfrage("SELECT a.Abteilung FROM tbl_In_Abteilung i, tbl_Mitglied m, tbl_N_Abteilung a WHERE i.ID_Mitglied = m.ID_Mitglied AND i.ID_Abt_Nr = a.ID_Abteilung AND m.Mitgliedsnummer = 1001 ORDER BY a.Abt_Nr"))
    End Sub

    <Fact>
    Public Sub Zweiter_Lauf_aktualisiert_und_entfernt_Kontakte_gegangener_Mitglieder()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        Uebertragen(f, "ABC")
        ' The second run still reports 17 and the count stays 17, so existing contacts are updated
        ' and not duplicated.
        Assert.Equal({"Es wurden 17 Mitglieder importiert"}, Uebertragen(f, "ABC"))
        Assert.Equal(17, KontakteIn(Kontakte()).Count)

        ' nächster Start: Mitglied 1018 ist nicht mehr in der Mitgliederdatei
        Installieren(Function(z) z.StartsWith("Mitglied;1018;"))
        f = Hauptfenster(neustart:=True)
        Uebertragen(f, "ABC")
        Dim ordner As Outlook.MAPIFolder = Kontakte()
        Assert.Equal(16, KontakteIn(ordner).Count)
        Assert.Null(Kontakt(ordner, 1018))
    End Sub

    <Fact>
    Public Sub Mitglied_ohne_Zeile_in_Sync_haelt_an_und_behaelt_seinen_Kontakt()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        Uebertragen(f, "ABC")
        ' nächster Start: die Arbeitsdatenbank nimmt Mitglied 1003 nicht an
        f = Hauptfenster(neustart:=True)
        ' The trigger goes in after Hauptfenster because opening the window copies a fresh
        ' Sync.icx, which would replace a trigger created earlier.
        Abfrage("CREATE TRIGGER ohne1003 BEFORE INSERT ON tbl_Mitglied WHEN NEW.Mitgliedsnummer = 1003 BEGIN SELECT RAISE(ABORT, 'gesperrt'); END")
        ' The single message names the member and his name, and no success message follows; his
        ' contact from the first run remains.
        Assert.StartsWith("Folgender Importfehler ist aufgetreten:" & vbCrLf & "Mitglied 1003 (Müller, Jürgen): ", Uebertragen(f, "ABC").Single)
        Assert.NotNull(Kontakt(Kontakte(), 1003))
    End Sub

    <Fact>
    Public Sub Testversion_uebertraegt_hoechstens_15_Mitglieder()
        Dim f As frm_StartOutlookUpdate = Hauptfenster(registriert:=False)

        ' von den ersten 15 Sätzen ist einer ausgetreten
        Assert.Equal({"Die Testversion hat 14 Mitglieder importiert"}, Uebertragen(f, "ABC"))
        Assert.Equal(14, KontakteIn(Kontakte()).Count)
        Assert.Equal({"14"}, Abfrage("SELECT count(*) FROM tbl_Mitglied"))
    End Sub

    <Fact>
    Public Sub Ausgetretene_Mitglieder_nur_mit_Option_und_in_Verteiler_nur_mit_zweiter_Option()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        f.cb_ImportAustritt.Checked = True
        Uebertragen(f, "ABC")
        ' With only cb_ImportAustritt, the departed member gets the base category and no
        ' department categories.
        Assert.Equal("LORVEVIK Verein", Kontakt(Kontakte(), 1005).Categories)
        Assert.Equal({"05.05.1950|31.12.2019"}, Abfrage("SELECT Geburtsdatum, Austritt FROM tbl_Mitglied WHERE Mitgliedsnummer = 1005"))

        f.cb_austrittInVerteiler.Checked = True
        Uebertragen(f, "ABC")
        ' With both options, his department category is added, and the count is 17 active members
        ' plus 1005, which makes 18.
        Assert.Equal("LORVEVIK Verein;ABC Fußball", Kontakt(Kontakte(), 1005).Categories)
        Assert.Equal(18, KontakteIn(Kontakte()).Count)
    End Sub

    <Fact>
    Public Sub Verteilerlisten_je_Abteilung_und_neu_erstellen()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        f.ckb_Verteilerlisten.Checked = True
        Uebertragen(f, "ABC")
        ' Three lists are expected, one for each of departments 01 to 03, with members in the
        ' stored order.
        Assert.Equal(3, Kontakte().Items.Cast(Of Object).OfType(Of Outlook.DistListItem).Count)
        Assert.Equal({"Jürgen Müller", "Anna Schmidt", "Tom Turner", "Willi Wolf", "Zoe Zimmer", "Dora Dietz"}, Verteiler("LORVEVIK Turnen"))

        ' Jürgen Müller ist nicht mehr beim Turnen: ohne "neu erstellen" bleibt er in der Liste, mit nicht
        Installieren(Function(z) z.StartsWith("Mitglied;1003;"), {"Mitglied;1003;Jürgen;Müller;Lindenweg 3;12346;Neudorf;03.03.1970;0123 3333;;;;;;;01"})
        f = Hauptfenster(neustart:=True)
        ' The list option comes back from the settings saved by the previous transfer.
        Assert.True(f.ckb_Verteilerlisten.Checked)
        Uebertragen(f, "ABC")
        Assert.Contains("Jürgen Müller", Verteiler("LORVEVIK Turnen"))
        f.ckb_neuVerteiler.Checked = True
        Uebertragen(f, "ABC")
        Assert.DoesNotContain("Jürgen Müller", Verteiler("LORVEVIK Turnen"))
    End Sub

    <Fact>
    Public Sub Ohne_Telefon_und_Email_kein_Kontakt_mit_Option()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        f.ckb_TelMailContact.Checked = True
        Uebertragen(f, "ABC")
        Dim ordner As Outlook.MAPIFolder = Kontakte()
        ' Member 1006 has neither phone nor email, while 1004 has only email, so 17 - 1 = 16.
        Assert.Null(Kontakt(ordner, 1006))
        Assert.NotNull(Kontakt(ordner, 1004))  ' nur Email
        Assert.Equal(16, KontakteIn(ordner).Count)
    End Sub

    <Fact>
    Public Sub Eigener_Ordner_neben_oder_in_Kontakte_und_leerer_Name()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        f.rb_UserDefOrdner.Checked = True
        Assert.True(f.txt_benutzerDefOrdner.Visible And f.cb_AsSubfolder.Visible)
        ' Without the subfolder option, the folder is created beside Contacts, in its parent's
        ' Folders.
        f.cb_AsSubfolder.Checked = False
        f.txt_benutzerDefOrdner.Text = "Verein"
        Uebertragen(f, "ABC")
        ' vorhandener Ordner wird weiter benutzt
        Assert.Equal({"Es wurden 17 Mitglieder importiert"}, Uebertragen(f, "ABC"))
        Assert.Equal(17, KontakteIn(Kontakte().Parent.Folders.Item("Verein")).Count)
        Assert.Empty(KontakteIn(Kontakte()))

        ' With the subfolder option, the folder is created inside Contacts instead.
        f.cb_AsSubfolder.Checked = True
        f.txt_benutzerDefOrdner.Text = "Unterordner"
        Uebertragen(f, "ABC")
        Assert.Equal(17, KontakteIn(Kontakte().Folders.Item("Unterordner")).Count)

        ' A name of only spaces is rejected with one message, and the update button becomes
        ' visible again.
        f.txt_benutzerDefOrdner.Text = "  "
        Assert.Equal({"Bitte geben Sie einen gültigen Namen ein."}, Uebertragen(f, "ABC"))
        Assert.True(f.btn_Update.Visible)
    End Sub

    <Fact>
    Public Sub Leerer_und_unbekannter_Mandant_werden_gemeldet()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        ' A Mandant of a single space counts as empty, while an unknown code gets its own message.
        Assert.Equal({"Bitte einen gültigen Mandanten eintagen"}, Uebertragen(f, " "))
        Dim meldung As String = Uebertragen(f, "XYZ").Single
        Assert.StartsWith("Mandant mit dem Kürzel XYZ existiert nicht.", meldung)
        ' No Outlook file was written, so neither attempt transferred anything.
        Assert.False(File.Exists(Environment.GetEnvironmentVariable("OUTLOOK_STANDIN")))
    End Sub

    <Fact>
    Public Sub Abbrechen_haelt_die_Uebertragung_an()
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        ' nebenbei runs on every 50 ms timer tick during the transfer and clicks Abort once it is
        ' visible and enabled.
        Dim meldungen As List(Of String) = Uebertragen(f, "ABC",
            Sub()
                If f.btn_Abort.Visible AndAlso f.btn_Abort.Enabled Then f.btn_Abort.PerformClick()
            End Sub)
        ' After aborting there is no message, the status and progress bar are reset, and no
        ' Outlook file exists.
        Assert.Empty(meldungen)
        Assert.Equal("Status", f.tslbl_Status.Text)
        Assert.Equal(0, f.tspgb_Load.Value)
        Assert.True(f.btn_Update.Visible)
        Assert.False(File.Exists(Environment.GetEnvironmentVariable("OUTLOOK_STANDIN")))
    End Sub

    <Fact>
    Public Sub Mitgliedsdatei_nicht_lesbar_meldet_Zugriff_verweigert()
        ' Mandant XYZ is added to the installation, and then its member file is deleted, so
        ' reading it must fail.
        Installieren(dazu:={"Mandant;XYZ", "Abteilung;01;Chor"})
        File.Delete(Path.Combine(Installation, "Daten", "XYZ", "XYZmitgl.dat"))
        Dim f As frm_StartOutlookUpdate = Hauptfenster()
        Assert.Contains("Zugriff auf Mitgliedsdaten verweigert!", Uebertragen(f, "XYZ").First)
    End Sub

End Class
