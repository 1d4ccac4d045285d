' Copies a template Jet database to the temp folder and fills it from a client's pool and member
' files. It then writes the members into an Outlook contacts folder as contacts tagged with one
' fixed category, optionally with one distribution list per department. The run starts from
' btn_Update_Click and goes through MandatenImport: departments via Import_Verein_Stammdaten,
' members via Lesen_Mitglieder and Speichern_Mitgl_DS, contacts via dbSearch, and cleanup via
' deleteContact. Every loop shares the letItRun flag and calls Application.DoEvents, so the Abort
' button, a failed list save or a failed member insert can stop the work between records. The run
' uses the temp Sync.icx copy, which copyDB creates when the form is built, checkVersion reads,
' and the Disposed handler deletes.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System.Threading
Imports Microsoft.Office.Interop


Public Class frm_StartOutlookUpdate
    ''' <summary>
    ''' The field initializer runs before the constructor body, so Outlook is started as soon as the
    ''' form object exists. Every folder lookup in dbSearch, delVerteiler, verteilerLAnlegen and
    ''' deleteContact goes through this instance's Session.
    ''' </summary>
    Public AppOutlook As Outlook.Application = New Outlook.ApplicationClass
    Public MSGAnsW As String
    Public SatzCounter As Integer
    ''' <summary>
    ''' Shared, and set only by checkVersion. While it is False, dbSearch stops after 15 saved
    ''' contacts and reports the run as a test version.
    ''' </summary>
    Public Shared IsRegist As Boolean
    ''' <summary>
    ''' Cancel flag for the whole run. btn_Abort_Click clears it, and so do a failed
    ''' distribution-list save and a reported member insert error. Each loop reads it after
    ''' DoEvents, and btn_Update_Click sets it back to True once a run ends so the next run can
    ''' start.
    ''' </summary>
    Public letItRun As Boolean = True
    Private mMandant As String
    ''' <summary>
    ''' The template file sits next to the executable. The working copy of strSyncDB lives in the
    ''' temp folder, and the connections built in this form point at that copy, never at the
    ''' template.
    ''' </summary>
    Private strLeerDB As String = "Leersync.icx"
    Private strSyncDB As String = "Sync.icx"
    Dim DatenPfad As String = Application.StartupPath

    ''' <summary>
    ''' copyDB must run before checkVersion, because checkVersion reads tbl_Version from the fresh
    ''' temp copy. If the template is missing, copyDB ends the process before the form is ever
    ''' shown.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        copyDB()
        checkVersion()

    End Sub

    ''' <summary>
    ''' The whole import runs on the UI thread inside this handler. The Abort button shown here can
    ''' only be clicked because the import loops call Application.DoEvents.
    ''' </summary>
    Private Sub btn_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Update.Click
        btn_Update.Enabled = False
        btn_Update.Hide()
        btn_Abort.Enabled = True
        btn_Abort.Show()
        Application.DoEvents()

        mMandant = Trim(txt_Mandant.Text)

        ' The options are saved before the folder name and the client are checked. A run rejected
        ' below still keeps the entered choices for the next start.
        My.Settings.Mandant = mMandant
        My.Settings.BenDefOrdner = rb_UserDefOrdner.Checked
        My.Settings.Verteiler = ckb_Verteilerlisten.Checked
        My.Settings.Kontakte = ckb_TelMailContact.Checked
        My.Settings.newDist = ckb_neuVerteiler.Checked
        My.Settings.leftPersonsToDist = cb_austrittInVerteiler.Checked
        My.Settings.importleftPersons = cb_ImportAustritt.Checked
        My.Settings.Unterordner = cb_AsSubfolder.Checked

        If rb_UserDefOrdner.Checked Then
            ' Comparing the text with "" is true for any non-empty string. A blank name puts the
            ' buttons back and returns before the settings are saved.
            If Trim(txt_benutzerDefOrdner.Text) > "" Then
                My.Settings.Ordner = Trim(txt_benutzerDefOrdner.Text)
            Else
                MessageBox.Show("Bitte geben Sie einen gültigen Namen ein.", "Ordner ungültig", MessageBoxButtons.OK, MessageBoxIcon.Error)
                btn_Update.Enabled = True
                btn_Update.Show()
                btn_Abort.Enabled = False
                btn_Abort.Hide()
                txt_benutzerDefOrdner.Focus()
                Exit Sub
            End If
        End If

        '1.0.0.2 Einstellungen speichern
        My.Settings.Save()

        ' An empty client code is rejected only here, after the settings are already saved. No
        ' file is touched in that case.
        If mMandant = "" Then
            btn_Abort.Enabled = False
            btn_Abort.Visible = False
            btn_Update.Enabled = True
            btn_Update.Visible = True
            MessageBox.Show("Bitte einen gültigen Mandanten eintagen", "Kein Mandant Gefunden", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' MandatenImport returns once all steps have finished or been cancelled. Resetting
            ' letItRun afterwards means a cancelled run does not block the next click.
            MandatenImport()
            btn_Abort.Enabled = False
            btn_Abort.Hide()
            btn_Update.Enabled = True
            btn_Update.Show()
            letItRun = True
        End If

    End Sub
    Private Sub Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Help.Click
        ' The help file path is relative to the startup folder, and frm_Update is passed as the
        ' parent window of the help viewer.
        Dim HelpFile As String = Application.StartupPath & "\help\lorvevik-2-outlook-help.chm"
        System.Windows.Forms.Help.ShowHelp(frm_Update, HelpFile)

    End Sub


    Private Sub btn_Abort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Abort.Click
        btn_Abort.Enabled = False
        btn_Abort.Hide()
        btn_Update.Enabled = True
        btn_Update.Show()
        ' Only the flag and the progress display change here. The running loop stops the next time
        ' it calls DoEvents and reads letItRun.
        letItRun = False
        tspgb_Load.Value = 0
        tslbl_Status.Text = "Status"
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        End
    End Sub

    Private Sub UpdateSuchenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpdateSuchenToolStripMenuItem.Click
        frm_Update.Show()

    End Sub

    Private Sub InfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InfoToolStripMenuItem.Click
        frm_Info.Show()
    End Sub

    Private Sub frm_StartOutlookUpdate_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Removes the temp working copy on close. If the file is still locked, the handler waits
        ' one second and leaves the file; the next start's copyDB deletes it before copying.
        If File.Exists(Path.GetTempPath & "\" & strSyncDB) Then
            Try
                File.Delete(Path.GetTempPath & "\" & strSyncDB)
            Catch ex As Exception
                Thread.Sleep(1000)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Restores the saved options into the controls. Setting Checked can fire the CheckedChanged
    ''' handlers below, which resize the group boxes as they would on a click.
    ''' </summary>
    Private Sub frm_StartOutlookUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        btn_Abort.Enabled = False
        btn_Abort.Hide()

        txt_Mandant.Text = My.Settings.Mandant.ToUpper

        'Ordnerauswahl
        lbl_KontOrdner.Visible = False
        lbl_infotext.Visible = False
        txt_benutzerDefOrdner.Visible = False
        txt_benutzerDefOrdner.Text = My.Settings.Ordner

        If My.Settings.BenDefOrdner Then
            rb_UserDefOrdner.Checked = True
        Else
            rb_StandartKOrdner.Checked = True
        End If

        ckb_Verteilerlisten.Checked = My.Settings.Verteiler

        ckb_TelMailContact.Checked = My.Settings.Kontakte

        txt_benutzerDefOrdner.Text = My.Settings.Ordner

        cb_AsSubfolder.Checked = My.Settings.Unterordner


    End Sub

    ''' <summary>
    ''' The group box height changes by a relative 45 pixels each time. It stays balanced only
    ''' because every check is followed by an uncheck. Unchecking also clears ckb_neuVerteiler; that
    ''' handler acts only on checking, so the handlers cannot loop.
    ''' </summary>
    Private Sub ckb_Verteilerlisten_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckb_Verteilerlisten.CheckedChanged
        If ckb_Verteilerlisten.Checked Then
            lbl_infotext.Text = "Vor dem Erstellen der Verteilerlisten wird Outlook Sie eventuell " & vbCrLf & _
            "darauf hinweisen, dass ein fremdes Programm auf das Adressbuch zugreifen möchte." & _
            vbCrLf & "Bitte gewähren Sie diesen Zugriff für ein paar Minuten."
            pb_info.Visible = True
            lbl_infotext.Visible = True
            gb_Verteiler.Height += 45
            ckb_neuVerteiler.Location = New System.Drawing.Point(6, 85)
        Else
            pb_info.Visible = False
            lbl_infotext.Visible = False
            ckb_neuVerteiler.Checked = False
            gb_Verteiler.Height -= 45
            ckb_neuVerteiler.Location = New System.Drawing.Point(6, 40)

        End If
    End Sub

    ''' <summary>
    ''' Together with cb_austrittInVerteiler_CheckedChanged this forms a chain. Checking the "left
    ''' members into lists" box checks ckb_neuVerteiler, and that in turn checks
    ''' ckb_Verteilerlisten.
    ''' </summary>
    Private Sub ckb_neuVerteiler_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckb_neuVerteiler.CheckedChanged

        If ckb_neuVerteiler.Checked Then
            ckb_Verteilerlisten.Checked = True
        End If

    End Sub

    Private Sub rb_StandartKOrdner_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_StandartKOrdner.CheckedChanged
        txt_benutzerDefOrdner.Visible = False
        lbl_KontOrdner.Visible = False
    End Sub

    ''' <summary>
    ''' Runs both when the radio button gets checked and when it loses the check, so the height
    ''' changes by plus or minus 64 depending on Checked. An empty folder name is filled with the
    ''' default category text so the later Add call gets a name.
    ''' </summary>
    Private Sub rb_UserDefOrdner_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rb_UserDefOrdner.CheckedChanged
        'Kontakteordner Benutzerdefiniert wählen
        lbl_KontOrdner.Visible = True
        txt_benutzerDefOrdner.Visible = True
        If txt_benutzerDefOrdner.Text.Trim = "" Then
            txt_benutzerDefOrdner.Text = "LORVEVIK Verein"
        End If
        If rb_UserDefOrdner.Checked Then
            gb_KontaktOrdner.Height += 64
            cb_AsSubfolder.Visible = True
        Else
            gb_KontaktOrdner.Height -= 64
            cb_AsSubfolder.Visible = False

        End If
    End Sub


    Private Sub cb_austrittInVerteiler_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_austrittInVerteiler.CheckedChanged
        If cb_austrittInVerteiler.Checked = True Then
            ckb_neuVerteiler.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the steps in a fixed order: DatasetEinstellen, a check that the pool file exists, the
    ''' department import, the member import, then dbSearch. Errors from the two import functions
    ''' are shown but do not stop the run, so dbSearch still works on whatever reached Sync.icx.
    ''' </summary>
    Private Sub MandatenImport()

        Dim InfoPool As FileInfo
        Dim MandantID As Long
        Dim ImportMandanten As New Class_PoolImport(mMandant)
        Dim FileLen As Integer
        Dim AktText As String

        DatasetEinstellen()

        InfoPool = My.Computer.FileSystem.GetFileInfo(ImportMandanten.getPoolPath)
        If File.Exists(InfoPool.FullName) Then
            ' The file length is converted with CInt, so a pool larger than Integer.MaxValue bytes
            ' throws an OverflowException here.
            FileLen = CInt(InfoPool.Length)
        Else
            MessageBox.Show("Mandant mit dem Kürzel " & mMandant & " existiert nicht." & _
                            vbCrLf & vbCrLf & _
                            "Importvorgang wird abgebrochen", "Mandant fehlt", MessageBoxButtons.OK, MessageBoxIcon.Error)

            txt_Mandant.Select()
            Exit Sub
        End If

        AktText = Import_Verein_Stammdaten(MandantID, mMandant)
        If AktText <> "" Then
            MessageBox.Show("Folgender Importfehler ist aufgetreten:" & AktText, "Fehler", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        '
        ' Lesen der Mitgliederdaten
        ' 
        AktText = Lesen_Mitglieder(MandantID, mMandant, FileLen)
        If AktText <> "" Then
            MessageBox.Show("Folgender Importfehler ist aufgetreten:" & AktText, _
                "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        'Übertragung nach Outlook
        dbSearch()

    End Sub
    ''' <summary>
    ''' Syncs the members in tbl_Mitglied into the chosen Outlook folder in three progress phases.
    ''' Step 2 collects the member numbers already in Outlook, step 3 adds or updates one contact
    ''' per row, and step 4 is deleteContact. The connection opened here serves the member reader,
    ''' the department readers and the deletes of members who have left.
    ''' </summary>
    Private Sub dbSearch()

        Dim WorkFolder As Outlook.MAPIFolder
        Dim intCountOutlook As Integer 'Zähler für Outlook-Kontakte
        Dim Contact As Outlook.ContactItem = Nothing

        Dim cmdFill As System.Data.OleDb.OleDbCommand
        Dim myConn As New System.Data.OleDb.OleDbConnection

        Dim myDataTabtmp As DataTable = Nothing
        Dim myAdapterTmp As System.Data.OleDb.OleDbDataAdapter
        Dim myReader As System.Data.OleDb.OleDbDataReader 'DB Kontakte

        Dim custmyFolder As Outlook.MAPIFolder

        ' Marks every contact this code owns. The Restrict filters here and katName in
        ' deleteContact must use the same text, or old contacts are never found or deleted.
        Dim strKateg As String = "LORVEVIK Verein"
        Dim Fachgruppe As OleDbDataReader = Nothing
        Dim SatzExist As Boolean = False
        Dim DeleteSatzCmd As OleDb.OleDbCommand
        ' Starts as an empty array. It grows by one slot per contact found in step 2 and holds the
        ' member numbers as text.
        Dim arMitgl(-1) As Object
        Dim IntegerAnzahl As Integer = 0
        Dim strVerteiler As String = "LORVEVIK Verteiler "
        intCountOutlook = 0
        btn_Abort.Enabled = False

        'Sammeln aller Outlook-Kontakte
        'Adresslisten Name einlesen

        If rb_UserDefOrdner.Checked = True Then
            If cb_AsSubfolder.Checked = True Then
                'Setzen als Unterordner von Kontakte
                custmyFolder = AppOutlook.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
            Else
                'Setzen als Unterordner von Kommunikationsordnern
                custmyFolder = AppOutlook.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts).Parent
            End If

            ' Folders.Add throws when the name is already taken. The existing folder is then
            ' fetched by name, and if that also fails the method stops before anything is written.
            Try
                'Erstellen des benutzerdefinierten Addressordners durch Erstellung
                WorkFolder = custmyFolder.Folders.Add(Trim(txt_benutzerDefOrdner.Text), Outlook.OlDefaultFolders.olFolderContacts)
                WorkFolder.ShowAsOutlookAB = True
            Catch ex As Exception
                'Der Ordnername ist bereits in Benutzung
                Try
                    WorkFolder = custmyFolder.Folders.Item(Trim(txt_benutzerDefOrdner.Text))
                Catch
                    MessageBox.Show("Ordner mit dem Namen '" & Trim(txt_benutzerDefOrdner.Text) & " existiert bereits.",
                                                     "", MessageBoxButtons.OK)
                    Exit Sub
                End Try
            End Try
        Else
            'Kontaktebuch als Parent-Folder
            WorkFolder = AppOutlook.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
        End If

        ' The distribution lists are deleted before the member loop rebuilds them, so they are
        ' recreated from the current department assignments only.
        If ckb_neuVerteiler.Checked Then
            'Vorsorglich die Verteilerlisten löschen
            delVerteiler(WorkFolder)

        End If

        tspgb_Load.Maximum = WorkFolder.Items.Restrict("[Kategorien]='" & strKateg & "'").Count
        tspgb_Load.Minimum = 0
        tspgb_Load.Step = 1
        tslbl_Status.Text = "Schritt 2/4"

        Application.DoEvents()
        'Sammeln der Outlook-Kontakte in der Kategorie LORVEVIK Verein
        If letItRun Then
            ' Each contact in the category adds its member number as text. Step 3 compares these
            ' strings against the database values, also turned into text.
            For Each Contact In WorkFolder.Items.Restrict("[Kategorien]='" & strKateg & "'")
                ReDim Preserve arMitgl(IntegerAnzahl)
                arMitgl.SetValue(Contact.UserProperties("LORVEVIKMitgliedsnummer").Value.ToString, IntegerAnzahl)
                IntegerAnzahl += 1
                tspgb_Load.PerformStep()
            Next
        Else
            Abort()
            Exit Sub
        End If

        tspgb_Load.Value = 0

        'Verbindung zur DB Sync.icx aufbauen

        myConn.ConnectionString = _
                                        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.GetTempPath & "\" & strSyncDB + ";Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
        myConn.Open()
        cmdFill = myConn.CreateCommand

        'Einlesen des Datensatzes der zukünftigen Kontakte aus Sync.icx
        cmdFill.CommandText = "select * from tbl_Mitglied WHERE Nachname is not null AND trim(Nachname) > ''"
        ' The DataTable is filled only to count the rows for the progress bar. The adapter opens
        ' its own connection, and the reader below runs the same query again to walk the rows.
        myAdapterTmp = New OleDbDataAdapter(cmdFill.CommandText, myConn.ConnectionString)
        myDataTabtmp = New DataTable()
        myAdapterTmp.Fill(myDataTabtmp)
        SatzCounter = myDataTabtmp.Rows.Count

        myReader = cmdFill.ExecuteReader

        tspgb_Load.Maximum = SatzCounter
        tspgb_Load.Minimum = 0
        tspgb_Load.Step = 1
        tslbl_Status.Text = "Schritt 3/4"
        While myReader.Read()
            If letItRun = False Then
                Exit While
            End If
            ' Trial limit: intCountOutlook goes up once per saved contact. After the 15th save it
            ' is 15, so 15 > 14 stops the loop before a 16th contact is written.
            If (Not IsRegist) And (intCountOutlook > 14) Then
                Exit While
            End If

            ' If the member number is already in arMitgl, the existing contact is reused.
            ' Otherwise a new contact item is added to the folder.
            SatzExist = False
            'Prüfung auf  Existenz einer Mitgliedsnummer


            If Array.IndexOf(arMitgl, myReader("Mitgliedsnummer").ToString) <> -1 Then
                ' Satz ist ist schon vorhanden und muss nicht hinzugefügt werden
                SatzExist = True
                ' The loop body is empty on purpose. In VB a For Each with a variable declared
                ' outside leaves that variable on the last item, so Contact ends up as the contact
                ' matching this member number.
                For Each Contact In WorkFolder.Items.Restrict("[Kategorien]='" & strKateg & "'" & _
                                                      " AND [LORVEVIKMitgliedsnummer] = '" & myReader("Mitgliedsnummer").ToString & "'")
                Next
            End If
            If Not SatzExist Then
                'Neue Zeile in Outlook hinzufügen
                Contact = WorkFolder.Items.Add(Outlook.OlItemType.olContactItem)
            End If

            'Benötigte Properties füllen
            Dim MitgliedID As Outlook.UserProperty = Contact.UserProperties.Add("MitgliedID", _
                                            Outlook.OlUserPropertyType.olNumber, True, 1)
            ' Both numeric user properties are requested on every row, whether the contact is new
            ' or reused. The value is only set below when the number field is not blank.
            Dim LORVEVIKMNr As Outlook.UserProperty = Contact.UserProperties.Add("LORVEVIKMitgliedsnummer", _
                                            Outlook.OlUserPropertyType.olNumber, True, 1)

            'Fachgruppen laden
            Dim sqlCommand As OleDbCommand
            sqlCommand = myConn.CreateCommand()
            ' Loads the member's department names through the link table. The reader is closed at
            ' the end of each branch and again after the branches, before the next row.
            sqlCommand.CommandText = "select tbl_N_Abteilung.Abteilung" & _
                    " as myAbt" & _
                    " FROM tbl_N_Abteilung, tbl_In_Abteilung" & _
                    " WHERE tbl_In_Abteilung.ID_Mitglied = " & myReader("ID_Mitglied").ToString & _
                    " AND  tbl_In_Abteilung.ID_Abt_Nr = tbl_N_Abteilung.ID_Abteilung"
            Try
                Fachgruppe = sqlCommand.ExecuteReader
            Catch ex As Exception
            End Try

            ' When left members are imported, each member passing the contact filter gets a
            ' contact regardless of exit date. When they are not, the exit date decides between
            ' saving a contact and deleting the member's row.
            If cb_ImportAustritt.Checked = True Then

                ' With "only with phone or mail" checked, a row needs at least one of private
                ' phone, email or business phone. Rows that fail keep their tbl_Mitglied row, so
                ' deleteContact leaves any existing contact for them in place.
                If (ckb_TelMailContact.Checked = True And (Trim(myReader("Telefon_Privat").ToString) > "" Or Trim(myReader("Email").ToString) > "" Or Trim(myReader("Telefon_Dienstlich").ToString) > "")) _
                    Or (ckb_TelMailContact.Checked = False) Then
                    'Fachgruppen dem Kontakt-Objekt hinzufügen
                    If Trim(myReader("Mitgliedsnummer").ToString) > "" Then
                        LORVEVIKMNr.Value = myReader("Mitgliedsnummer").ToString
                    End If

                    If Trim(myReader("Vorname").ToString) > "" Then Contact.FirstName = myReader("Vorname").ToString
                    If Trim(myReader("Nachname").ToString) > "" Then Contact.LastName = myReader("Nachname").ToString
                    ' The address is built as street, a line break, then postal code, a space and
                    ' the town. For example "Hauptstr. 1", "12345" and "Ort" give "Hauptstr. 1" on
                    ' one line and "12345 Ort" on the next.
                    If Trim(myReader("Strasse").ToString & myReader("PLZ").ToString & myReader("Ort").ToString) > "" Then Contact.HomeAddress = myReader("Strasse").ToString & vbCrLf & myReader("PLZ").ToString & " " & myReader("Ort").ToString
                    If Trim(myReader("Telefon_Privat").ToString) > "" Then Contact.HomeTelephoneNumber = myReader("Telefon_Privat").ToString
                    If Trim(myReader("Email").ToString) > "" Then Contact.Email1Address = myReader("Email").ToString
                    If Trim(myReader("Telefon_Dienstlich").ToString) > "" Then Contact.BusinessTelephoneNumber = myReader("Telefon_Dienstlich").ToString
                    If Trim(myReader("Fax").ToString) > "" Then Contact.OtherTelephoneNumber = myReader("Fax").ToString
                    If Trim(myReader("Handy_1").ToString) > "" Then Contact.MobileTelephoneNumber = myReader("Handy_1").ToString
                    If Trim(myReader("Homepage").ToString) > "" Then Contact.BusinessHomePage = myReader("Homepage").ToString
                    ' The categories are reset to the base category before the departments are
                    ' added. A reused contact therefore drops department categories it no longer
                    ' has.
                    Contact.Categories = strKateg
                    ' This first save means that verteilerLAnlegen adds a contact that already
                    ' exists in the folder. The second save after the department loop stores the
                    ' added categories.
                    Contact.Save()
                    intCountOutlook += 1

                    'Prüfen ob Mitgl. zum aktuellen Datum noch dabei ist
                    Dim austrittsdatum As Date
                    Dim AktuellesDatum As Date

                    ' The date is rebuilt from the short date string, so the time of day is
                    ' dropped. An exit date of today is not later than today and counts as already
                    ' left.
                    AktuellesDatum = CDate(Now.ToShortDateString)
                    austrittsdatum = myReader("Austritt")

                    ' With this option every imported member, including those who have left, gets
                    ' department categories and list entries. Without it, only members with no
                    ' exit date or a future one do.
                    If cb_austrittInVerteiler.Checked = True Then  'Austritt in Verteiler

                        While Fachgruppe.Read

                            ' Each department adds one category of the form client code, space,
                            ' department name. For client ABC and department Jugend that is "ABC
                            ' Jugend", joined with ";" to what is there.
                            Contact.Categories = Contact.Categories & ";" & mMandant & " " & Fachgruppe("myAbt").ToString
                            strVerteiler = "LORVEVIK " & Fachgruppe("myAbt").ToString
                            If ckb_Verteilerlisten.Checked = True Then verteilerLAnlegen(Contact, WorkFolder, strVerteiler)

                        End While

                    Else

                        ' Only members with no exit date or an exit date after today get
                        ' department categories and list entries. Left members keep their contact
                        ' but stay out of the lists.
                        If austrittsdatum = CDate("31.12.1899") Or austrittsdatum > AktuellesDatum Then
                            'Mitglieder übernehmen (im Kontaktebuch ablegen)
                            While Fachgruppe.Read
                                'ohne Austrittsdatum oder Austrittsdatum später als heute

                                Contact.Categories = Contact.Categories & ";" & mMandant & " " & Fachgruppe("myAbt").ToString
                                strVerteiler = "LORVEVIK " & Fachgruppe("myAbt").ToString
                                If ckb_Verteilerlisten.Checked = True Then verteilerLAnlegen(Contact, WorkFolder, strVerteiler)

                            End While

                        End If
                    End If

                    If Not Fachgruppe.IsClosed Then Fachgruppe.Close()
                    Contact.Save()

                End If

            Else
                'Prüfen ob Mitgl. zum aktuellen Datum noch dabei ist
                Dim austrittsdatum As Date
                Dim AktuellesDatum As Date

                AktuellesDatum = CDate(Now.ToShortDateString)
                austrittsdatum = myReader("Austritt")


                ' Same member test as the other branch. Here a member who has left gets no contact
                ' at all, and their row is deleted further down.
                If austrittsdatum = CDate("31.12.1899") Or austrittsdatum > AktuellesDatum Then
                    If (ckb_TelMailContact.Checked = True And (Trim(myReader("Telefon_Privat").ToString) > "" Or Trim(myReader("Email").ToString) > "" Or Trim(myReader("Telefon_Dienstlich").ToString) > "")) _
                        Or (ckb_TelMailContact.Checked = False) Then
                        'Fachgruppen dem Kontakt-Objekt hinzufügen
                        If Trim(myReader("Mitgliedsnummer").ToString) > "" Then
                            LORVEVIKMNr.Value = myReader("Mitgliedsnummer").ToString
                        End If

                        If Trim(myReader("Vorname").ToString) > "" Then Contact.FirstName = myReader("Vorname").ToString
                        If Trim(myReader("Nachname").ToString) > "" Then Contact.LastName = myReader("Nachname").ToString
                        If Trim(myReader("Strasse").ToString & myReader("PLZ").ToString & myReader("Ort").ToString) > "" Then Contact.HomeAddress = myReader("Strasse").ToString & vbCrLf & myReader("PLZ").ToString & " " & myReader("Ort").ToString
                        If Trim(myReader("Telefon_Privat").ToString) > "" Then Contact.HomeTelephoneNumber = myReader("Telefon_Privat").ToString
                        If Trim(myReader("Email").ToString) > "" Then Contact.Email1Address = myReader("Email").ToString
                        If Trim(myReader("Telefon_Dienstlich").ToString) > "" Then Contact.BusinessTelephoneNumber = myReader("Telefon_Dienstlich").ToString
                        If Trim(myReader("Fax").ToString) > "" Then Contact.OtherTelephoneNumber = myReader("Fax").ToString
                        If Trim(myReader("Handy_1").ToString) > "" Then Contact.MobileTelephoneNumber = myReader("Handy_1").ToString
                        If Trim(myReader("Homepage").ToString) > "" Then Contact.BusinessHomePage = myReader("Homepage").ToString
                        Contact.Categories = strKateg
                        Contact.Save()
                        intCountOutlook += 1


                        'ckb_Verteilerlisten checked
                        While Fachgruppe.Read

                            Contact.Categories = Contact.Categories & ";" & mMandant & " " & Fachgruppe("myAbt").ToString
                            strVerteiler = "LORVEVIK " & Fachgruppe("myAbt").ToString
                            If ckb_Verteilerlisten.Checked = True Then verteilerLAnlegen(Contact, WorkFolder, strVerteiler)

                        End While

                        'Ist bereits geschlossen, wenn der Schleifendurchlauf ohne treffer dastand
                        If Not Fachgruppe.IsClosed Then Fachgruppe.Close()
                        Contact.Save()
                    End If
                Else
                    ' Mitglied ist bereits ausgetreten.
                    Try
                        ' Deleting the row of a left member is what removes their contact.
                        ' deleteContact later finds no tbl_Mitglied row for that number and
                        ' deletes the Outlook contact.
                        Dim c_Deletestring As String = "DELETE FROM tbl_Mitglied WHERE ID_Mitglied=" & myReader("ID_Mitglied")
                        DeleteSatzCmd = New OleDb.OleDbCommand(c_Deletestring, myConn)
                        DeleteSatzCmd.ExecuteNonQuery()
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try


                End If

            End If

            ' Rows that saved no contact (left, or without phone and mail) close their reader here.
            If Not Fachgruppe.IsClosed Then Fachgruppe.Close()

            tspgb_Load.PerformStep()

            ' Checking the flag after each row lets an Abort click, or a failed list save in
            ' verteilerLAnlegen, end the loop. Step 4 still runs afterwards; it checks the flag
            ' again and returns early.
            Application.DoEvents()
            If letItRun = False Then
                Abort()
                Exit While
            End If

        End While



        ' The connection is closed before step 4 because deleteContact opens its own connection to
        ' the same temp file.
        myConn.Close()
        tspgb_Load.Value = 0

        deleteContact(WorkFolder)
        If Not IsRegist Then
            MessageBox.Show("Die Testversion hat " & intCountOutlook.ToString & " Mitglieder importiert", "Import erfolgreich", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Es wurden " & intCountOutlook.ToString & " Mitglieder importiert", "Import erfolgreich", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


    End Sub

    ''' <summary>
    ''' Compares every department row in tbl_N_Abteilung with every item in the folder. It deletes
    ''' the distribution lists whose name matches the one dbSearch builds in strVerteiler for that
    ''' department.
    ''' </summary>
    Private Function delVerteiler(ByVal AddressListe As Outlook.MAPIFolder) As Boolean
        Dim objElement As Object
        Dim item As Outlook.DistListItem
        Dim readerAbt As OleDbDataReader
        Dim theConn As OleDbConnection
        Dim cmd As OleDbCommand
        'Verteiler der Abteilungen aus der DB löschen
        theConn = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.GetTempPath & "\" & strSyncDB + ";Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
        cmd = New OleDbCommand("select Abteilung From tbl_N_Abteilung", theConn)

        theConn.Open()
        readerAbt = cmd.ExecuteReader()
        While readerAbt.Read()
            For Each objElement In AddressListe.Items
                If TypeOf objElement Is Outlook.DistListItem Then
                    item = objElement
                    If item.DLName = "LORVEVIK " & readerAbt("Abteilung").ToString Then
                        item.Delete()
                    End If
                End If
            Next
        End While
        theConn.Close()

    End Function


    ''' <summary>
    ''' Resets only the progress display. Each caller must still leave its own loop, which every
    ''' call site does right after calling Abort.
    ''' </summary>
    Public Sub Abort()
        tspgb_Load.Value = 0
        tslbl_Status.Text = "Status"
        tspgb_Load.Visible = False
    End Sub

    ''' <summary>
    ''' Adds one contact to the distribution list with the given name, creating the list the first
    ''' time it is needed. Several members of one department therefore share one list.
    ''' </summary>
    Private Sub verteilerLAnlegen(ByVal Contact As Outlook.ContactItem, ByVal AddressListe As Outlook.MAPIFolder, ByVal VerteilerName As String)
        Dim CustReci As Outlook.Recipient
        Dim CLItem As Outlook.DistListItem

        Try
            ' Items.Item with a string looks the list up by name and throws when none exists. The
            ' catch then creates and saves a new list with that name.
            CLItem = AddressListe.Items.Item(VerteilerName)

        Catch obj As Exception
            CLItem = AddressListe.Items.Add(Outlook.OlItemType.olDistributionListItem)
            CLItem.DLName = VerteilerName
            CLItem.Save()

        End Try
        Application.DoEvents()
        'Arbeitet weiter
        If letItRun = False Then
            Abort()
        Else
            ' The recipient is resolved from the contact's full name. If resolving or adding
            ' fails, the error is ignored and the contact is left out of this list.
            CustReci = AddressListe.Session.CreateRecipient(Contact.FullName)
            Try

                CustReci = AddressListe.Session.CreateRecipient(Contact.FullName)
                CustReci.Resolve()
                CLItem.AddMember(CustReci)

            Catch ex As Exception
            End Try

            ' A failed list save clears letItRun. That stops dbSearch at its next flag check and
            ' skips the rest of the run.
            Try
                CLItem.Save()
            Catch ex As Exception
                letItRun = False
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Deletes every contact in the owned category whose member number no longer has a row in
    ''' tbl_Mitglied. This covers members removed from the source data and left members whose rows
    ''' dbSearch deleted.
    ''' </summary>
    Private Sub deleteContact(ByVal Addressliste As Outlook.MAPIFolder)

        Dim counter As Integer = 0 'Zähler für um den SQL Record aufzurufen
        Dim cmdCheckMember As OleDb.OleDbCommand 'Objekt wird genutzt, um nicht vorhandene Mitglieder zu finden
        Dim testConnSync As New OleDb.OleDbConnection 'Connection zur Sync.icx

        Dim Contact As Outlook.ContactItem = Nothing
        Dim katName As String = "LORVEVIK Verein"
        Dim AktMNr As Object
        Dim MitglNrs As Double()
        Dim countItemsKat As Integer

        Try

            testConnSync.ConnectionString = _
                            "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.GetTempPath & "\Sync.icx;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
            cmdCheckMember = testConnSync.CreateCommand

            testConnSync.Open()
            'Anzahl der Items in der Kategorie LORVEVIK Verein zählen
            countItemsKat = Addressliste.Items.Restrict("[Kategorien]='" & katName & "'").Count
            'Progressbar beschriften

            Try
                Application.DoEvents()

                If letItRun = False Then
                    testConnSync.Close()
                    Abort()

                    Exit Sub
                End If

                tspgb_Load.Maximum = countItemsKat
                tspgb_Load.Minimum = 0
                tspgb_Load.Step = 1
                tslbl_Status.Text = "Schritt 4/4"

            Catch ex As Exception

            End Try

            'Mitgliedsstammzahlen in ein Array zusammenfassen
            ReDim MitglNrs(countItemsKat)
            Try
                Dim AktPos As Integer = 0
                For Each Contact In Addressliste.Items.Restrict("[Kategorien]='" & katName & "'")
                    ' A contact without a readable number throws here. The catch ends the
                    ' collection, and the slots not yet filled stay 0.
                    MitglNrs(AktPos) = CDbl(Contact.UserProperties("LORVEVIKMitgliedsnummer").Value)
                    AktPos += 1
                Next
            Catch ex As Exception

            End Try

            Try
                ' ReDim MitglNrs(n) creates n + 1 slots, numbered 0 to n. The bound Length - 2
                ' equals n - 1, so the loop visits exactly the n filled slots. For example, 3
                ' contacts give slots 0 to 3, and the loop runs 0 to 1... to 2.
                For i As Integer = 0 To (MitglNrs.Length - 2)
                    AktMNr = MitglNrs(i)
                    ' Find returns the first contact with this member number. If no contact
                    ' matches, Contact is Nothing and the Delete call below throws into the silent
                    ' catch.
                    Contact = Addressliste.Items.Find("[LORVEVIKMitgliedsnummer]=" & AktMNr)
                    AktMNr = Convert.ToString(AktMNr)

                    cmdCheckMember.CommandText = "select count(*) from tbl_Mitglied WHERE Mitgliedsnummer = " & AktMNr
                    counter = CInt(cmdCheckMember.ExecuteScalar)

                    ' A count of zero means the member is no longer in the freshly filled
                    ' Sync.icx, so the Outlook contact is deleted.
                    If counter = 0 Then
                        Contact.Delete()
                    End If

                    counter = 0
                    tspgb_Load.PerformStep()

                    Application.DoEvents()
                    If letItRun = False Then
                        Abort()
                        testConnSync.Close()
                        Exit Sub
                    End If

                Next
            Catch ex As Exception

            End Try

            testConnSync.Close()
            tspgb_Load.Value = 0
            tslbl_Status.Text = "Status"
            tspgb_Load.Visible = False

        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Reads the client's pool file record by record and upserts each department record into
    ''' tbl_N_Abteilung, keyed by its two-character number. Returns "" on success or a message when
    ''' ReadPool reports the open-failed value on the first read.
    ''' </summary>
    Public Function Import_Verein_Stammdaten(ByVal ID_Bestand As Long, ByVal sBestand As String) As String
        Dim Fehlermeldung As String = ""
        Dim ImportPool As Class_PoolImport
        Dim Pool_DS As String = Space(1500)
        Dim AktPartnerID As Long
        Dim AktAbt_Nr As String
        Dim AktAbt_Bez As String
        Dim AktSatzart As String
        Dim sSQL As String
        Dim retAbt As Integer

        '
        '
        ImportPool = New Class_PoolImport(sBestand)
        ImportPool.openPool()
        Pool_DS = ImportPool.ReadPool

        Select Case Pool_DS

            Case "bmpFNObmp"
                ' open failed
                Fehlermeldung = "Bestand " & sBestand & " nicht vorhanden ---> bitte überprüfen !"
            Case Else

                Dim MySqlCmd As Data.OleDb.OleDbCommand

                Dim AbtConn As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Path.GetTempPath & "\Sync.icx;Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD")


                AbtConn.Open()
                AktPartnerID = 0

                ' Daten der Abteilungen einlesen und in Abteilung Tabellen schreiben

                Do While Not (Pool_DS = "bmpEOFbmp")
                    AktPartnerID = AktPartnerID + 1

                    ' The padding is put in front of the record, so the positions 47, 49 and 51
                    ' below count the padding first and then the record's own characters.
                    Pool_DS = "..........................................." & Pool_DS
                    AktSatzart = Mid(Pool_DS, 47, 2)


                    Application.DoEvents()
                    If letItRun = False Then
                        Abort()
                        Exit Do
                    End If


                    ' Only records of type "bt" are written. Every other record type is read past
                    ' without any database work.
                    Select Case AktSatzart
                        Case "bt" ' Abteilung lesen und in die DB schreiben und ID lesen

                            AktAbt_Nr = Trim(Mid(Pool_DS, 49, 2))
                            AktAbt_Bez = Trim(Mid(Pool_DS, 51, 25))

                            ' OleDb matches the ? placeholders by position, not by parameter name.
                            ' That is why the UPDATE adds Abteilung before Abt_Nr while the INSERT
                            ' adds them in the opposite order.
                            sSQL = "SELECT Count(Abt_Nr) FROM tbl_N_Abteilung WHERE Abt_Nr = ?;"
                            MySqlCmd = New Data.OleDb.OleDbCommand(sSQL, AbtConn)
                            MySqlCmd.Parameters.AddWithValue("@Abt_Nr", AktAbt_Nr)
                            Dim Iresult = MySqlCmd.ExecuteScalar()

                            MySqlCmd.Parameters.Clear()
                            If Convert.ToInt32(Iresult) = 0 Then
                                sSQL = "  INSERT INTO tbl_N_Abteilung ( Abt_Nr , Abteilung " & _
                                       " )  VALUES (?, ?);"
                                MySqlCmd.Parameters.AddWithValue("@Abt_Nr", AktAbt_Nr)
                                MySqlCmd.Parameters.AddWithValue("@Abteilung", AktAbt_Bez)
                            Else
                                sSQL = "  UPDATE tbl_N_Abteilung SET Abteilung = ? WHERE Abt_Nr = ?;"
                                MySqlCmd.Parameters.AddWithValue("@Abteilung", AktAbt_Bez)
                                MySqlCmd.Parameters.AddWithValue("@Abt_Nr", AktAbt_Nr)
                            End If

                            MySqlCmd.CommandText = sSQL
                            retAbt = MySqlCmd.ExecuteNonQuery()
                    End Select

                    Me.Refresh()
                    Pool_DS = ImportPool.ReadPool
                Loop

                AbtConn.Close()
                ImportPool.closePool()

        End Select

        Return Fehlermeldung


    End Function

    ''' <summary>
    ''' Reads every member record from the member file and passes each one to Speichern_Mitgl_DS on
    ''' the cn connection. The loop runs until ReadMitgl returns the value that ends it. intGroesse
    ''' is not used.
    ''' </summary>
    Public Function Lesen_Mitglieder(ByVal ID_Mandant As Long, ByVal sMandant As String, _
                                         ByVal intGroesse As Integer) As String
        Dim Mitgl_DS As String
        Dim KartAktuell As Long
        Dim Fehlermeldung As String = ""
        Dim ImportMitgl As Class_MitglImport
        Mitgl_DS = Space(3200)

        ImportMitgl = New Class_MitglImport(sMandant)
        ImportMitgl.openMitgl()

        ' The progress maximum comes from MitglLength, and PerformStep is called once per record
        ' read.
        tspgb_Load.Maximum = ImportMitgl.MitglLength()
        tspgb_Load.Minimum = 0
        tspgb_Load.Step = 1
        tspgb_Load.Visible = True

        Mitgl_DS = ImportMitgl.ReadMitgl

        Select Case Mitgl_DS
            ' When the first read returns the open-failed value, the progress bar and status label
            ' are hidden and only a message is returned. No connection is opened and the member
            ' file is not closed here.
            Case "bmpFNObmp"
                ' open failed
                tspgb_Load.Visible = False
                tslbl_Status.Visible = False
                Fehlermeldung = vbCrLf & "Zugriff auf Mitgliedsdaten verweigert!" & vbCrLf & _
                    "Die Mitgliedsdaten werden bearbeitet." & vbCrLf & _
                    "Schließen Sie das 'Mitgleider pflegen' Fenster in LORVEVIK-Verein"
            Case Else

                ' cn is the connection every record is written through. conn is opened with the
                ' same connection string and is closed again after the loop.
                cn.Open()
                ' Open connection.
                KartAktuell = 0


                conn.ConnectionString = cn.ConnectionString
                conn.Open()

                Do While Not (Mitgl_DS = "bmpEOFbmp")

                    If letItRun = False Then
                        Abort()
                        Exit Do


                    End If

                    KartAktuell = KartAktuell + 1

                    'Progressbar
                    tspgb_Load.PerformStep()
                    'Auf Schließen des Programms reagieren - dann sofortigen abbruch durchführen

                    Application.DoEvents()

                    Speichern_Mitgl_DS(cn, ID_Mandant, Mitgl_DS)

                    Me.Refresh()
                    Mitgl_DS = ImportMitgl.ReadMitgl()
                Loop

                conn.Close()
                cn.Close()

                ImportMitgl.closeMitgl()

        End Select

        Return Fehlermeldung

    End Function

    ''' <summary>
    ''' Parses one fixed-width member record and writes one tbl_Mitglied row, then links the member
    ''' to up to seven departments. The link goes through tbl_In_Abteilung_Temp because the member's
    ''' database ID only exists after the insert. Errors after the member insert are reported and
    ''' stop the run through letItRun.
    ''' </summary>
    Private Sub Speichern_Mitgl_DS(ByVal m_Conn As OleDb.OleDbConnection, ByVal ID_Bestand As Long, ByVal sMitgl_DS As String)
        Dim AktMNr As Long
        Dim ALP As String()
        Dim AST As String()
        Dim sSQL As String
        Dim sSqlValues As String
        Dim sSqlFields As String
        ReDim ALP(1) : ReDim AST(1)
        Dim RecPos As Long
        Dim AktVorname As String
        Dim AktNachname As String
        Dim AktStrasse As String
        Dim AktPLZ As String
        Dim AktOrt As String
        Dim sGeburtsdatum As String
        Dim AktGeburtsdatum As DateTime
        Dim AktTelefon_Privat As String
        Dim AktTelefon_Dienstlich As String
        Dim AktFax As String
        Dim sAustritt As String
        Dim AktAustritt As DateTime
        Dim AktHandy1 As String
        Dim AktEmail As String
        Dim AktHomepage As String
        Dim Usercmd As Data.OleDb.OleDbCommand
        Dim i As Integer
        Dim RowsAffected As Integer
        Dim MNr As Long 'Mitglieds Tabellen ID nach dem Einfügen
        Dim MNr_ID As Long 'vorläufige Mitglieds ID
        Dim AbtID As Long
        Dim AbtMstCmd As Data.OleDb.OleDbCommand
        Application.DoEvents()

        If Not letItRun Then Exit Sub

        'Löschen aller Zeilen in der tbl_In_Abteilung_Temp
        sSQL = "  DELETE FROM tbl_In_Abteilung_Temp"
        ' The temp link table is emptied for each record, so by the time of the UPDATE and copy
        ' below it holds only this member's departments.
        AbtMstCmd = New Data.OleDb.OleDbCommand(sSQL, m_Conn)
        RowsAffected = AbtMstCmd.ExecuteNonQuery()

        ' Field positions with 1-based Mid: number 1-10, UID 11-25, first name 61-95, last name
        ' 96-130, street 166-200, postal code 201-205, town 206-240, birth date 307-316, private
        ' phone 321-335, business phone 336-350, fax 351-365, exit date 432-441. The department
        ' slots start at 551.
        RecPos = 1

        'Einlesen Mitgliedsnummer
        sSQL = Mid(sMitgl_DS, RecPos, 10) ' Mitglieds Nummer
        ' CLng throws on a non-numeric number field. This call is outside the Try below, so the
        ' exception goes back to Lesen_Mitglieder.
        AktMNr = CLng(sSQL)
        RecPos = RecPos + 10
        sAkt_M_Info(0) = sSQL
        ALP(0) = Trim(Mid(sMitgl_DS, RecPos, 15)) 'UID
        ALP(1) = "1" ' Akt_Partner_Satzart bei neuen Mitgliedern immer 1

        RecPos = RecPos + 50
        ' Apostrophes are removed from the first name only; the street has them removed when its
        ' parameter is added further down.
        AktVorname = Trim(Replace(Mid(sMitgl_DS, RecPos, 35), "'", ""))
        RecPos = RecPos + 35
        AktNachname = Trim(Mid(sMitgl_DS, RecPos, 35))
        RecPos = RecPos + 70
        sAkt_M_Info(1) = AktNachname & ", " & AktVorname 'Nachname, Vorname
        AktStrasse = Trim(Mid(sMitgl_DS, RecPos, 35))
        RecPos = RecPos + 35

        'Postleitzahl und Ort lesen
        AktPLZ = Trim(Mid(sMitgl_DS, RecPos, 5))
        RecPos = RecPos + 5
        AktOrt = Trim(Mid(sMitgl_DS, RecPos, 35))
        RecPos = RecPos + 101

        'Geburtsdatum
        sGeburtsdatum = Mid(sMitgl_DS, RecPos, 10)
        AktGeburtsdatum = String_TO_Datum(sGeburtsdatum)
        RecPos = RecPos + 14

        'Telefonnummern lesen
        AktTelefon_Privat = Trim(Mid(sMitgl_DS, RecPos, 15)) ' Privat
        RecPos = RecPos + 15

        AktTelefon_Dienstlich = Trim(Mid(sMitgl_DS, RecPos, 15)) ' Dienstlich
        RecPos = RecPos + 15

        AktFax = Trim(Mid(sMitgl_DS, RecPos, 15)) ' Fax
        RecPos = RecPos + 81
        'Austritt lesen
        sAustritt = Mid(sMitgl_DS, RecPos, 10)
        AktAustritt = String_TO_Datum(sAustritt)
        RecPos = RecPos + 119

        'Abteilungszuordnung ermitteln
        Application.DoEvents()
        If letItRun = False Then
            Abort()
            Exit Sub
        End If
        ' Seven department slots, each 28 characters apart, are read from positions 551, 579, 607,
        ' 635, 663, 691 and 719. After the loop RecPos is 747.
        For i = 1 To 7

            'Abteilung ermitteln
            AST(0) = Mid(sMitgl_DS, RecPos, 2)
            AbtID = Find_ID("ID_Abteilung", "tbl_N_Abteilung", "Abt_Nr", AST(0), "", 0, "", 0, 1)
            AST(1) = CStr(AbtID)

            'Write Beziehung into temp Tabelle
            RecPos = RecPos + 28


            ' Temporary value for ID_Mitglied in the temp rows. The UPDATE after the member insert
            ' overwrites it with the new member ID.
            MNr_ID = 1122334455
            ' A link row is written only when the department ID found exceeds 1.
            If AbtID > 1 Then
                'temp Tabelle anlegen ID_Mitglied vorerst leer - Lesen nachher in tempTabelle für Abteilungszuordnung
                sSqlFields = " ID_Mitglied,ID_Abt_Nr "
                sSqlValues = CStr(MNr_ID) & " ,'" & CStr(AbtID) & "'"
                sSqlValues = Replace(sSqlValues, "'NULL'", "NULL")
                sSQL = "  INSERT INTO tbl_In_Abteilung_Temp ( " & sSqlFields & " )  VALUES (" & sSqlValues & ");"

                Dim MySqlCmd As Data.OleDb.OleDbCommand
                MySqlCmd = New Data.OleDb.OleDbCommand(sSQL, m_Conn)
                RowsAffected = MySqlCmd.ExecuteNonQuery()


            End If 'Lese nächste Beziehungsdaten (Abteilungszuordnung aus 'Pooldatei')
        Next i

        ' The three skips move RecPos from 747 to 1304. Mobile phone is then read at 1304-1318,
        ' email at 1334-1383 and homepage at 1384-1433.
        RecPos = RecPos + 126

        RecPos = RecPos + 230

        RecPos = RecPos + 201

        AktHandy1 = Trim(Mid(sMitgl_DS, RecPos, 15))

        RecPos = RecPos + 30

        AktEmail = Trim(Mid(sMitgl_DS, RecPos, 50))
        RecPos = RecPos + 50

        AktHomepage = Trim(Mid(sMitgl_DS, RecPos, 50))

        sSqlFields = "   Mitgliedsnummer,ID_Anrede,Vorname,Nachname," & _
            "Strasse,PLZ,Ort,Geburtsdatum,Telefon_Privat,Telefon_Dienstlich,Fax,Handy_1," & _
            "Email,Homepage,Austritt"

        ' The member number, the fixed salutation value, the birth date from ddatum and the exit
        ' date in quotes are written straight into the SQL text. All other fields are ?
        ' placeholders, filled by position.
        sSqlValues = AktMNr & " , " & ALP(1) & " , ?, ?, ?, " & _
            "?, ?, " & ddatum(AktGeburtsdatum) & " , " & _
            "?, ?, ?, ?, " & _
            "?, ?, '" & AktAustritt & "'"


        sSQL = "  INSERT INTO tbl_Mitglied ( " & sSqlFields & " )  VALUES (" & sSqlValues & ");"


        Usercmd = New Data.OleDb.OleDbCommand(sSQL, m_Conn)
        ' These parameters must be added in the same order as the ? placeholders in sSqlValues,
        ' since OleDb ignores the names.
        Usercmd.Parameters.AddWithValue("@Vorname", AktVorname)
        Usercmd.Parameters.AddWithValue("@Nachname", AktNachname)
        Usercmd.Parameters.AddWithValue("@Strasse", Replace(AktStrasse, "'", ""))
        Usercmd.Parameters.AddWithValue("@PLZ", AktPLZ)
        Usercmd.Parameters.AddWithValue("@Ort", AktOrt)
        Usercmd.Parameters.AddWithValue("@Telefon_Privat", AktTelefon_Privat)
        Usercmd.Parameters.AddWithValue("@Telefon_Dienstlich", AktTelefon_Dienstlich)
        Usercmd.Parameters.AddWithValue("@Fax", AktFax)
        Usercmd.Parameters.AddWithValue("@Handy_1", AktHandy1)
        Usercmd.Parameters.AddWithValue("@Email", AktEmail)
        Usercmd.Parameters.AddWithValue("@Homepage", AktHomepage)

        ' A failure in this chain is reported and stops the run, because a member without a
        ' tbl_Mitglied row would lose its Outlook contact in deleteContact. Only a member insert
        ' refused for a number that already has its row (a repeated transfer) is passed over.
        Try
            RowsAffected = Usercmd.ExecuteNonQuery()

            ' Diff. Massnahmen durchführen, um die ID's der Mitglieder, die in Outlook importiert werden sollen, zu verwalten
            sSQL = "  SELECT MAX(ID_Mitglied) FROM tbl_Mitglied "
            Dim CmdID As New Data.OleDb.OleDbCommand(sSQL, m_Conn)
            ' The largest ID_Mitglied is taken as the ID of the row just inserted. This is the
            ' only place MNr gets a nonzero value, so MNr stays 0 if the member insert itself
            ' failed.
            MNr = CmdID.ExecuteScalar()

            sSQL = " UPDATE tbl_In_Abteilung_Temp SET ID_Mitglied = " & MNr

            Dim FindMNrCmd As New Data.OleDb.OleDbCommand(sSQL, m_Conn)
            ' Sets the new member ID on every row of the temp table, which holds only this
            ' member's department links.
            RowsAffected = FindMNrCmd.ExecuteScalar()

            sSQL = "   INSERT INTO tbl_In_Abteilung ( ID_Mitglied, ID_Abt_Nr )" & _
            " SELECT ID_Mitglied, ID_Abt_Nr FROM tbl_In_Abteilung_Temp;"

            ' Copies the completed links into tbl_In_Abteilung, where dbSearch reads the member's
            ' departments.
            Dim InsertCMDAbt As New Data.OleDb.OleDbCommand(sSQL, m_Conn)
            RowsAffected = InsertCMDAbt.ExecuteNonQuery()

        Catch error_found As Exception
            ' A nonzero MNr means the member row was inserted and a later linking step failed.
            ' With MNr still 0, the error counts only when Find_ID returns 0 for this member
            ' number. A counted error is shown and stops the whole import through letItRun.
            If MNr <> 0 Or Find_ID("ID_Mitglied", "tbl_Mitglied", "Mitgliedsnummer", AktMNr, "", 0, "", 0, 0) = 0 Then
                MessageBox.Show("Folgender Importfehler ist aufgetreten:" & vbCrLf & "Mitglied " & Trim(sAkt_M_Info(0)) & " (" & sAkt_M_Info(1) & "): " & error_found.Message & _
                                vbCrLf & vbCrLf & "Importvorgang wird abgebrochen", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                letItRun = False
            End If
        End Try


    End Sub

    Private Sub txt_Mandant_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Mandant.KeyPress
        ' Allowed key codes are 48-57 for the digits, 65-90 for upper-case letters, 97-122 for
        ' lower-case letters and 8 for Backspace. Any other key is swallowed and explained in a
        ' message.
        Dim keyAscii As Integer = Asc(e.KeyChar)

        Select Case keyAscii
            Case System.Windows.Forms.Keys.D0 To System.Windows.Forms.Keys.D9, _
                System.Windows.Forms.Keys.A To System.Windows.Forms.Keys.Z, _
                97 To 122, _
                Keys.Back
            Case Else
                e.Handled = True
                MessageBox.Show("Zulässige Eingaben im für den Mandanten sind," & vbCrLf & _
                                "Zahlen von 1 bis 9" & vbCrLf & _
                                "Buchstaben von A bis Z", _
                                "Falsche Eingabe", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Select
    End Sub

    ''' <summary>
    ''' Reads the first column of the first row of tbl_Version from the temp copy. An unreadable
    ''' table gives "", which is treated like the unregistered value. Any other value leaves
    ''' IsRegist unchanged.
    ''' </summary>
    Private Sub checkVersion()
        Dim checkString As String = ""
        Dim testRegConn As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.GetTempPath & "\" & strSyncDB + ";Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD")
        Dim RegistrySQL As String = "SELECT * FROM tbl_Version"
        testRegConn.Open()
        Dim cmdReg As New OleDb.OleDbCommand(RegistrySQL, testRegConn)
        Try

            checkString = CStr(cmdReg.ExecuteScalar())
        Catch ex As Exception
        End Try
        testRegConn.Close()
        My.Settings.Save()
        Select Case checkString
            ' Trial mode also disables the update menu entry, and dbSearch stops after 15
            ' contacts.
            Case "UNREGISTRIERT", ""

                lbl_VersionAblauf.Text = "TESTVERSION" & vbCrLf & "Sie können bis zu 15 Mitglieder importieren."
                UpdateSuchenToolStripMenuItem.Enabled = False
                IsRegist = False
            Case "REGISTRIERT"
                IsRegist = True
        End Select

    End Sub

    ''' <summary>
    ''' Replaces the temp working copy with a fresh copy of the template on every start, so each run
    ''' begins from the template's contents.
    ''' </summary>
    Private Sub copyDB()

        ' Without the template nothing can run. End stops the process right after the message.
        If Not IO.File.Exists(DatenPfad & "\" & strLeerDB) Then
            MessageBox.Show("Die Datei " & DatenPfad & "\" & strLeerDB & " konnte nicht gefunden werden.",
                            "Abbruch", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        End If

        Try
            '-------------------------------------------------------
            '-------------------------------------------------------
            If IO.File.Exists(IO.Path.GetTempPath & "\" & strSyncDB) Then
                IO.File.Delete(IO.Path.GetTempPath & "\" & strSyncDB)
            End If

            IO.File.Copy(DatenPfad & "\" & strLeerDB, IO.Path.GetTempPath & "\" & strSyncDB)
            '-------------------------------------------------------

            If Not IO.File.Exists(IO.Path.GetTempPath & "\" & strSyncDB) Then
                MessageBox.Show("Die Datei " & IO.Path.GetTempPath & "\" & strSyncDB & " konnte nicht gefunden werden.", "Abbruch", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Fehler bei der Dateiverwaltung", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the subfolders that match "???" and blanks any entry whose last three characters
    ''' include a backslash. For example, "C:\M\AB" ends in "\AB", which is "AB" without the
    ''' backslash; that is shorter than 3, so the entry becomes "". Returns Nothing when the folder
    ''' does not exist.
    ''' </summary>
    Private Function getMandanten(ByVal mandantPath As Object) As System.Array
        Dim MandatenPfad() As String = Nothing
        If Directory.Exists(mandantPath) Then
            MandatenPfad = Directory.GetDirectories(mandantPath, "???")
            For i As Integer = 0 To MandatenPfad.Length - 1
                If Mid(MandatenPfad(i), MandatenPfad(i).Length - 2, 3).ToUpper.Replace("\", "").Length < 3 Then
                    'Verzeichnisse wurden mit mehr als 3 Zeichen abgeschnitten (z.B. Pfadende)
                    'Irrelevante Verzeichnisse auf "" setzen
                    MandatenPfad(i) = ""
                End If
            Next

        End If

        Return MandatenPfad
    End Function

    Private Function readRegistry() As String
        Dim RegSubKeyList As Integer
        Dim lSearchDir As RegistryKey
        Dim strKeyPath As String
        Dim SearchFolder As String
        Dim dataDirectory As String
        Dim strSubkeys() As String
        Try
            'Standardpfad vom Verein in der Registry
            Try
                ' OpenSubKey returns Nothing for a missing key, so GetSubKeyNames throws and the
                ' catch tries the key path without Wow6432Node.
                lSearchDir = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\Musterhersteller")
                strKeyPath = "Software\Wow6432Node\Musterhersteller"
                strSubkeys = lSearchDir.GetSubKeyNames
            Catch ex As Exception
                lSearchDir = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Musterhersteller")
                strKeyPath = "Software\Musterhersteller"
                strSubkeys = lSearchDir.GetSubKeyNames
            End Try

            RegSubKeyList = lSearchDir.GetSubKeyNames.Length

            Application.DoEvents()
            If letItRun Then
                ' When several subkeys match, the last one wins. When none does, lSearchDir stays
                ' at the parent key, and Application_Path is read from there.
                For i As Integer = 0 To RegSubKeyList - 1
                    'Suche nach dem Pfad zum Verein in der Registry
                    If Mid(strSubkeys(i), 1, 10) = "LORVEVIK-Verein" Then
                        SearchFolder = strKeyPath & "\" & strSubkeys(i)
                        lSearchDir = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(SearchFolder)
                    End If
                Next
            Else
                Application.ExitThread()
            End If

            ' A missing Application_Path value makes ToString throw. The catch then shows the
            ' message, exits the application and returns "".
            strKeyPath = lSearchDir.GetValue("Application_Path").ToString()
            dataDirectory = strKeyPath

        Catch ex As Exception
            'Ohne Pfad kann hier nichts gemacht werden.
            MessageBox.Show("LORVEVIK-Verein auf dem System nicht vorhanden", "SolsaLin", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()

            dataDirectory = ""

        End Try

        Return dataDirectory
    End Function
    ''' <summary>
    ''' Scans the ini file in the given folder for the first line starting with "Pfad" and returns
    ''' that line from its sixth character on. For example, "Pfad=X" gives "X".
    ''' </summary>
    Private Function readIni(ByVal RegistryPath As String) As String
        Dim Suche As String = Nothing

        Dim PfadIni As String

        Dim fsIni As FileStream
        Dim srIni As StreamReader
        ' The folder and the file name are joined without a separator, so RegistryPath must
        ' already end with a backslash.
        PfadIni = RegistryPath & "v-2000.ini"

        ' The ini file is only read: without one there is no path, and none is created.
        If Not File.Exists(PfadIni) Then Return ""
        fsIni = New FileStream(PfadIni, FileMode.Open, FileAccess.Read)
        srIni = New StreamReader(fsIni)
        srIni.BaseStream.Seek(0, SeekOrigin.Begin)

        ' Stops at the first line starting with "Pfad" or at the end of the file. If no line
        ' matches, the last line read is what gets cut below.
        Do While Not Mid(Suche, 1, 4) = "Pfad" And Not srIni.EndOfStream
            Suche = srIni.ReadLine()
        Loop

        fsIni.Close()
        srIni.Close()

        Return Mid(Suche, 6)
    End Function

End Class
