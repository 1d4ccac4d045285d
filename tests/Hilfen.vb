<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Gemeinsames für die Tests: die Installation von LORVEVIK-Verein aus dem Stand-in, das Hauptfenster
''' als Standardinstanz wie im Programm, Meldungen, die geschlossen und gesammelt werden.
''' </summary>
Friend Module Hilfen

    Friend ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Friend ReadOnly Installation As String = Path.Combine(Path.GetTempPath, "solsalin-test-lorvevik")
    Friend ReadOnly SyncDB As String = Path.Combine(Path.GetTempPath, "Sync.icx")

    ''' <summary>Schreibt die Installation aus Beispiel.txt, ohne die Zeilen, die weglassen trifft.</summary>
    Friend Sub Installieren(Optional ByVal weglassen As Func(Of String, Boolean) = Nothing, Optional ByVal dazu() As String = Nothing)
        Dim zeilen As IEnumerable(Of String) = File.ReadAllLines(Path.Combine(Bin, "Beispiel.txt"))
        If weglassen IsNot Nothing Then zeilen = zeilen.Where(Function(z) Not weglassen(z))
        If dazu IsNot Nothing Then zeilen = zeilen.Concat(dazu)
        Dim eingabe As String = Path.GetTempFileName()
        File.WriteAllLines(eingabe, zeilen)
        If Directory.Exists(Installation) Then Directory.Delete(Installation, True)
        LorvevikVerein.Installation.Schreiben(eingabe, Installation)
    End Sub

    ''' <summary>Das Hauptfenster wie beim Programmstart, mit leerem Outlook und der Beispiel-Installation.</summary>
    Friend Function Hauptfenster(Optional ByVal registriert As Boolean = True, Optional ByVal neustart As Boolean = False) As frm_StartOutlookUpdate
        If neustart Then
            Schliessen()
            Global.SolsaLin.My.MySettings.Default.Reload()
        Else
            File.Delete(Environment.GetEnvironmentVariable("OUTLOOK_STANDIN"))
            ' jede Übertragung speichert ihre Optionen, der nächste Start lädt sie: zurück auf die Vorgaben
            Global.SolsaLin.My.MySettings.Default.Reset()
        End If
        Dim f As frm_StartOutlookUpdate = Global.SolsaLin.My.MyProject.Forms.frm_StartOutlookUpdate
        f.Show()
        ' die ausgelieferte Vorlage ist unregistriert; nur der Test setzt den registrierten Zweig
        frm_StartOutlookUpdate.IsRegist = registriert
        Return f
    End Function

    Friend Sub Schliessen()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
            f.Close()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Führt aktion aus; jede Meldung wird mit OK geschlossen, ihr Text gesammelt.</summary>
    Friend Function Meldungen(ByVal aktion As Action, Optional ByVal nebenbei As Action = Nothing) As List(Of String)
        Dim texte As New List(Of String)
        Dim erledigt As New HashSet(Of Form)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray
                    If f.GetType.Name = "MessageBoxForm" AndAlso erledigt.Add(f) Then
                        texte.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                        f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                    End If
                Next
                If nebenbei IsNot Nothing Then nebenbei()
            End Sub
        t.Start()
        Try
            aktion()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return texte
    End Function

    ''' <summary>Lässt die Nachrichtenschleife laufen, bis bedingung gilt (höchstens sekunden).</summary>
    Friend Function Warten(ByVal bedingung As Func(Of Boolean), Optional ByVal sekunden As Integer = 20) As Boolean
        Dim ende As Date = Now.AddSeconds(sekunden)
        While Not bedingung()
            If Now > ende Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>Überträgt mandant mit dem Knopf des Hauptfensters und gibt die Meldungen zurück.</summary>
    Friend Function Uebertragen(ByVal f As frm_StartOutlookUpdate, ByVal mandant As String, Optional ByVal nebenbei As Action = Nothing) As List(Of String)
        f.txt_Mandant.Text = mandant
        Return Meldungen(Sub() f.btn_Update.PerformClick(), nebenbei)
    End Function

    ''' <summary>Das Postfach, so wie der Outlook-Stand-in es zuletzt gespeichert hat.</summary>
    Friend Function Kontakte() As Outlook.MAPIFolder
        Return New Outlook.ApplicationClass().Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
    End Function

    Friend Function KontakteIn(ByVal ordner As Outlook.MAPIFolder) As List(Of Outlook.ContactItem)
        Return ordner.Items.Cast(Of Object).OfType(Of Outlook.ContactItem).ToList
    End Function

    Friend Function Kontakt(ByVal ordner As Outlook.MAPIFolder, ByVal nummer As Integer) As Outlook.ContactItem
        Return CType(ordner.Items.Find("[LORVEVIKMitgliedsnummer]=" & nummer), Outlook.ContactItem)
    End Function

    ''' <summary>Die Mitglieder der Verteilerliste name, wie der Outlook-Stand-in sie gespeichert hat.</summary>
    Friend Function Verteiler(ByVal name As String) As List(Of String)
        Return XDocument.Load(Environment.GetEnvironmentVariable("OUTLOOK_STANDIN")).Descendants("Verteiler") _
            .Single(Function(v) v.@DLName = name).Elements("Mitglied").Select(Function(m) m.@Name).ToList
    End Function

    ''' <summary>Eine Abfrage an Sync.icx, Zeilen als Texte mit | getrennt.</summary>
    Friend Function Abfrage(ByVal sql As String) As List(Of String)
        Dim zeilen As New List(Of String)
        Using verbindung As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & SyncDB)
            verbindung.Open()
            Using cmd As New Mono.Data.Sqlite.SqliteCommand(sql, verbindung), leser As Mono.Data.Sqlite.SqliteDataReader = cmd.ExecuteReader()
                While leser.Read()
                    zeilen.Add(String.Join("|", Enumerable.Range(0, leser.FieldCount).Select(Function(i) Convert.ToString(leser(i)))))
                End While
            End Using
        End Using
        Return zeilen
    End Function

End Module
