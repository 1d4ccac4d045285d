<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_StartOutlookUpdate
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_StartOutlookUpdate))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.tslbl_Status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tspgb_Load = New System.Windows.Forms.ToolStripProgressBar()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtrasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateSuchenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.myTabControl = New System.Windows.Forms.TabControl()
        Me.tp_Allgemein = New System.Windows.Forms.TabPage()
        Me.txt_Mandant = New System.Windows.Forms.TextBox()
        Me.lbl_VersionAblauf = New System.Windows.Forms.Label()
        Me.txt_Anzahl = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtMandantkennung = New System.Windows.Forms.TextBox()
        Me.btn_Update = New System.Windows.Forms.Button()
        Me.gb_KontaktOrdner = New System.Windows.Forms.GroupBox()
        Me.rb_StandartKOrdner = New System.Windows.Forms.RadioButton()
        Me.rb_UserDefOrdner = New System.Windows.Forms.RadioButton()
        Me.lbl_KontOrdner = New System.Windows.Forms.Label()
        Me.txt_benutzerDefOrdner = New System.Windows.Forms.TextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btn_Abort = New System.Windows.Forms.Button()
        Me.tp_Optionen = New System.Windows.Forms.TabPage()
        Me.gb_Verteiler = New System.Windows.Forms.GroupBox()
        Me.ckb_Verteilerlisten = New System.Windows.Forms.CheckBox()
        Me.ckb_neuVerteiler = New System.Windows.Forms.CheckBox()
        Me.pb_info = New System.Windows.Forms.PictureBox()
        Me.lbl_infotext = New System.Windows.Forms.Label()
        Me.ckb_TelMailContact = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cb_austrittInVerteiler = New System.Windows.Forms.CheckBox()
        Me.cb_ImportAustritt = New System.Windows.Forms.CheckBox()
        Me.cb_AsSubfolder = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.myTabControl.SuspendLayout()
        Me.tp_Allgemein.SuspendLayout()
        Me.gb_KontaktOrdner.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tp_Optionen.SuspendLayout()
        Me.gb_Verteiler.SuspendLayout()
        CType(Me.pb_info, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslbl_Status, Me.tspgb_Load})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 320)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(671, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'tslbl_Status
        '
        Me.tslbl_Status.Name = "tslbl_Status"
        Me.tslbl_Status.Size = New System.Drawing.Size(39, 17)
        Me.tslbl_Status.Text = "Status"
        '
        'tspgb_Load
        '
        Me.tspgb_Load.BackColor = System.Drawing.SystemColors.ControlText
        Me.tspgb_Load.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.tspgb_Load.Name = "tspgb_Load"
        Me.tspgb_Load.Size = New System.Drawing.Size(240, 16)
        Me.tspgb_Load.Step = 1
        Me.tspgb_Load.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiToolStripMenuItem, Me.ExtrasToolStripMenuItem, Me.HilfeToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(671, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BeendenToolStripMenuItem})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.DateiToolStripMenuItem.Text = "Datei"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Image = CType(resources.GetObject("BeendenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        '
        'ExtrasToolStripMenuItem
        '
        Me.ExtrasToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateSuchenToolStripMenuItem})
        Me.ExtrasToolStripMenuItem.Name = "ExtrasToolStripMenuItem"
        Me.ExtrasToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.ExtrasToolStripMenuItem.Text = "Extras"
        '
        'UpdateSuchenToolStripMenuItem
        '
        Me.UpdateSuchenToolStripMenuItem.Name = "UpdateSuchenToolStripMenuItem"
        Me.UpdateSuchenToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.UpdateSuchenToolStripMenuItem.Text = "Update suchen..."
        '
        'HilfeToolStripMenuItem
        '
        Me.HilfeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InfoToolStripMenuItem, Me.Help})
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        Me.HilfeToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HilfeToolStripMenuItem.Text = "Hilfe"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.Size = New System.Drawing.Size(98, 22)
        Me.InfoToolStripMenuItem.Text = "Info"
        '
        'Help
        '
        Me.Help.Name = "Help"
        Me.Help.ShortcutKeyDisplayString = ""
        Me.Help.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.Help.Size = New System.Drawing.Size(98, 22)
        Me.Help.Text = "?"
        '
        'myTabControl
        '
        Me.myTabControl.Controls.Add(Me.tp_Allgemein)
        Me.myTabControl.Controls.Add(Me.tp_Optionen)
        Me.myTabControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.myTabControl.Location = New System.Drawing.Point(0, 31)
        Me.myTabControl.Name = "myTabControl"
        Me.myTabControl.SelectedIndex = 0
        Me.myTabControl.Size = New System.Drawing.Size(671, 289)
        Me.myTabControl.TabIndex = 0
        '
        'tp_Allgemein
        '
        Me.tp_Allgemein.Controls.Add(Me.txt_Mandant)
        Me.tp_Allgemein.Controls.Add(Me.lbl_VersionAblauf)
        Me.tp_Allgemein.Controls.Add(Me.txt_Anzahl)
        Me.tp_Allgemein.Controls.Add(Me.Label1)
        Me.tp_Allgemein.Controls.Add(Me.txtMandantkennung)
        Me.tp_Allgemein.Controls.Add(Me.btn_Update)
        Me.tp_Allgemein.Controls.Add(Me.gb_KontaktOrdner)
        Me.tp_Allgemein.Controls.Add(Me.PictureBox1)
        Me.tp_Allgemein.Controls.Add(Me.btn_Abort)
        Me.tp_Allgemein.Location = New System.Drawing.Point(4, 22)
        Me.tp_Allgemein.Name = "tp_Allgemein"
        Me.tp_Allgemein.Padding = New System.Windows.Forms.Padding(3)
        Me.tp_Allgemein.Size = New System.Drawing.Size(663, 263)
        Me.tp_Allgemein.TabIndex = 0
        Me.tp_Allgemein.Text = "Allgemein"
        Me.tp_Allgemein.UseVisualStyleBackColor = True
        '
        'txt_Mandant
        '
        Me.txt_Mandant.Location = New System.Drawing.Point(88, 16)
        Me.txt_Mandant.MaxLength = 3
        Me.txt_Mandant.Name = "txt_Mandant"
        Me.txt_Mandant.Size = New System.Drawing.Size(42, 20)
        Me.txt_Mandant.TabIndex = 1
        '
        'lbl_VersionAblauf
        '
        Me.lbl_VersionAblauf.AutoSize = True
        Me.lbl_VersionAblauf.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_VersionAblauf.ForeColor = System.Drawing.Color.Red
        Me.lbl_VersionAblauf.Location = New System.Drawing.Point(273, 180)
        Me.lbl_VersionAblauf.Name = "lbl_VersionAblauf"
        Me.lbl_VersionAblauf.Size = New System.Drawing.Size(0, 16)
        Me.lbl_VersionAblauf.TabIndex = 29
        '
        'txt_Anzahl
        '
        Me.txt_Anzahl.AutoSize = True
        Me.txt_Anzahl.Location = New System.Drawing.Point(292, 7)
        Me.txt_Anzahl.Name = "txt_Anzahl"
        Me.txt_Anzahl.Size = New System.Drawing.Size(56, 13)
        Me.txt_Anzahl.TabIndex = 39
        Me.txt_Anzahl.Text = "txt_Anzahl"
        Me.txt_Anzahl.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "LORVEVIK-Mandant"
        '
        'txtMandantkennung
        '
        Me.txtMandantkennung.Location = New System.Drawing.Point(276, 4)
        Me.txtMandantkennung.Name = "txtMandantkennung"
        Me.txtMandantkennung.Size = New System.Drawing.Size(10, 20)
        Me.txtMandantkennung.TabIndex = 37
        Me.txtMandantkennung.Visible = False
        '
        'btn_Update
        '
        Me.btn_Update.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_Update.Image = CType(resources.GetObject("btn_Update.Image"), System.Drawing.Image)
        Me.btn_Update.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Update.Location = New System.Drawing.Point(11, 199)
        Me.btn_Update.Name = "btn_Update"
        Me.btn_Update.Size = New System.Drawing.Size(201, 58)
        Me.btn_Update.TabIndex = 6
        Me.btn_Update.Text = "Outlook Übertragung starten"
        Me.btn_Update.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Update.UseVisualStyleBackColor = True
        '
        'gb_KontaktOrdner
        '
        Me.gb_KontaktOrdner.Controls.Add(Me.cb_AsSubfolder)
        Me.gb_KontaktOrdner.Controls.Add(Me.rb_StandartKOrdner)
        Me.gb_KontaktOrdner.Controls.Add(Me.rb_UserDefOrdner)
        Me.gb_KontaktOrdner.Controls.Add(Me.lbl_KontOrdner)
        Me.gb_KontaktOrdner.Controls.Add(Me.txt_benutzerDefOrdner)
        Me.gb_KontaktOrdner.Location = New System.Drawing.Point(5, 47)
        Me.gb_KontaktOrdner.Name = "gb_KontaktOrdner"
        Me.gb_KontaktOrdner.Size = New System.Drawing.Size(347, 65)
        Me.gb_KontaktOrdner.TabIndex = 2
        Me.gb_KontaktOrdner.TabStop = False
        Me.gb_KontaktOrdner.Text = "Kontakt-Ordner Auswahl"
        '
        'rb_StandartKOrdner
        '
        Me.rb_StandartKOrdner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rb_StandartKOrdner.AutoSize = True
        Me.rb_StandartKOrdner.Location = New System.Drawing.Point(6, 19)
        Me.rb_StandartKOrdner.Name = "rb_StandartKOrdner"
        Me.rb_StandartKOrdner.Size = New System.Drawing.Size(317, 17)
        Me.rb_StandartKOrdner.TabIndex = 3
        Me.rb_StandartKOrdner.TabStop = True
        Me.rb_StandartKOrdner.Text = "Einfügen der LORVEVIK-Mitglieder in den Standard Kontakte-Ordner"
        Me.rb_StandartKOrdner.UseVisualStyleBackColor = True
        '
        'rb_UserDefOrdner
        '
        Me.rb_UserDefOrdner.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rb_UserDefOrdner.AutoSize = True
        Me.rb_UserDefOrdner.Location = New System.Drawing.Point(6, 42)
        Me.rb_UserDefOrdner.Name = "rb_UserDefOrdner"
        Me.rb_UserDefOrdner.Size = New System.Drawing.Size(326, 17)
        Me.rb_UserDefOrdner.TabIndex = 4
        Me.rb_UserDefOrdner.TabStop = True
        Me.rb_UserDefOrdner.Text = "Einfügen der LORVEVIK-Mitglieder in einen benutzerdefinierten Ordner"
        Me.rb_UserDefOrdner.UseVisualStyleBackColor = True
        '
        'lbl_KontOrdner
        '
        Me.lbl_KontOrdner.AutoSize = True
        Me.lbl_KontOrdner.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_KontOrdner.Location = New System.Drawing.Point(24, 62)
        Me.lbl_KontOrdner.Name = "lbl_KontOrdner"
        Me.lbl_KontOrdner.Size = New System.Drawing.Size(260, 13)
        Me.lbl_KontOrdner.TabIndex = 80
        Me.lbl_KontOrdner.Text = "Wählen Sie bitte den Namen für den Kontakte-Ordner"
        '
        'txt_benutzerDefOrdner
        '
        Me.txt_benutzerDefOrdner.Location = New System.Drawing.Point(27, 78)
        Me.txt_benutzerDefOrdner.MaxLength = 50
        Me.txt_benutzerDefOrdner.Name = "txt_benutzerDefOrdner"
        Me.txt_benutzerDefOrdner.Size = New System.Drawing.Size(305, 20)
        Me.txt_benutzerDefOrdner.TabIndex = 5
        Me.txt_benutzerDefOrdner.Text = "LORVEVIK-Verein"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(354, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(306, 91)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 40
        Me.PictureBox1.TabStop = False
        '
        'btn_Abort
        '
        Me.btn_Abort.Image = CType(resources.GetObject("btn_Abort.Image"), System.Drawing.Image)
        Me.btn_Abort.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_Abort.Location = New System.Drawing.Point(11, 199)
        Me.btn_Abort.Name = "btn_Abort"
        Me.btn_Abort.Size = New System.Drawing.Size(200, 58)
        Me.btn_Abort.TabIndex = 7
        Me.btn_Abort.Text = "Übertragung abbrechen"
        Me.btn_Abort.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Abort.UseVisualStyleBackColor = True
        '
        'tp_Optionen
        '
        Me.tp_Optionen.Controls.Add(Me.gb_Verteiler)
        Me.tp_Optionen.Controls.Add(Me.ckb_TelMailContact)
        Me.tp_Optionen.Controls.Add(Me.GroupBox1)
        Me.tp_Optionen.Location = New System.Drawing.Point(4, 22)
        Me.tp_Optionen.Name = "tp_Optionen"
        Me.tp_Optionen.Padding = New System.Windows.Forms.Padding(3)
        Me.tp_Optionen.Size = New System.Drawing.Size(663, 263)
        Me.tp_Optionen.TabIndex = 2
        Me.tp_Optionen.Text = "Optionen"
        Me.tp_Optionen.UseVisualStyleBackColor = True
        '
        'gb_Verteiler
        '
        Me.gb_Verteiler.Controls.Add(Me.ckb_Verteilerlisten)
        Me.gb_Verteiler.Controls.Add(Me.ckb_neuVerteiler)
        Me.gb_Verteiler.Controls.Add(Me.pb_info)
        Me.gb_Verteiler.Controls.Add(Me.lbl_infotext)
        Me.gb_Verteiler.Location = New System.Drawing.Point(8, 116)
        Me.gb_Verteiler.Name = "gb_Verteiler"
        Me.gb_Verteiler.Size = New System.Drawing.Size(647, 63)
        Me.gb_Verteiler.TabIndex = 12
        Me.gb_Verteiler.TabStop = False
        Me.gb_Verteiler.Text = "Verteilerlisten"
        '
        'ckb_Verteilerlisten
        '
        Me.ckb_Verteilerlisten.AutoSize = True
        Me.ckb_Verteilerlisten.Location = New System.Drawing.Point(6, 17)
        Me.ckb_Verteilerlisten.Name = "ckb_Verteilerlisten"
        Me.ckb_Verteilerlisten.Size = New System.Drawing.Size(221, 17)
        Me.ckb_Verteilerlisten.TabIndex = 14
        Me.ckb_Verteilerlisten.Text = "Verteilerlisten für die Abteilungen erstellen"
        Me.ckb_Verteilerlisten.UseVisualStyleBackColor = True
        '
        'ckb_neuVerteiler
        '
        Me.ckb_neuVerteiler.AutoSize = True
        Me.ckb_neuVerteiler.Location = New System.Drawing.Point(6, 40)
        Me.ckb_neuVerteiler.Name = "ckb_neuVerteiler"
        Me.ckb_neuVerteiler.Size = New System.Drawing.Size(332, 17)
        Me.ckb_neuVerteiler.TabIndex = 13
        Me.ckb_neuVerteiler.Text = "Verteilerlisten neu erstellen (In Outlook löschen und neu anlegen)"
        Me.ckb_neuVerteiler.UseVisualStyleBackColor = True
        '
        'pb_info
        '
        Me.pb_info.Image = CType(resources.GetObject("pb_info.Image"), System.Drawing.Image)
        Me.pb_info.Location = New System.Drawing.Point(6, 37)
        Me.pb_info.Name = "pb_info"
        Me.pb_info.Size = New System.Drawing.Size(34, 36)
        Me.pb_info.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pb_info.TabIndex = 50
        Me.pb_info.TabStop = False
        Me.pb_info.Visible = False
        '
        'lbl_infotext
        '
        Me.lbl_infotext.AutoSize = True
        Me.lbl_infotext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_infotext.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.lbl_infotext.Location = New System.Drawing.Point(46, 37)
        Me.lbl_infotext.Name = "lbl_infotext"
        Me.lbl_infotext.Size = New System.Drawing.Size(14, 13)
        Me.lbl_infotext.TabIndex = 52
        Me.lbl_infotext.Text = "1"
        '
        'ckb_TelMailContact
        '
        Me.ckb_TelMailContact.AutoSize = True
        Me.ckb_TelMailContact.Location = New System.Drawing.Point(14, 18)
        Me.ckb_TelMailContact.Name = "ckb_TelMailContact"
        Me.ckb_TelMailContact.Size = New System.Drawing.Size(305, 17)
        Me.ckb_TelMailContact.TabIndex = 8
        Me.ckb_TelMailContact.Text = "Kontakte ohne Telefon und Email Angaben nicht speichern"
        Me.ckb_TelMailContact.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cb_austrittInVerteiler)
        Me.GroupBox1.Controls.Add(Me.cb_ImportAustritt)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(305, 69)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ausgetretene Mitglieder"
        '
        'cb_austrittInVerteiler
        '
        Me.cb_austrittInVerteiler.AutoSize = True
        Me.cb_austrittInVerteiler.Location = New System.Drawing.Point(6, 43)
        Me.cb_austrittInVerteiler.Name = "cb_austrittInVerteiler"
        Me.cb_austrittInVerteiler.Size = New System.Drawing.Size(245, 17)
        Me.cb_austrittInVerteiler.TabIndex = 11
        Me.cb_austrittInVerteiler.Text = "Ausgetretene Mitglieder in Verteiler aufnehmen"
        Me.cb_austrittInVerteiler.UseVisualStyleBackColor = True
        '
        'cb_ImportAustritt
        '
        Me.cb_ImportAustritt.AutoSize = True
        Me.cb_ImportAustritt.Location = New System.Drawing.Point(6, 19)
        Me.cb_ImportAustritt.Name = "cb_ImportAustritt"
        Me.cb_ImportAustritt.Size = New System.Drawing.Size(191, 17)
        Me.cb_ImportAustritt.TabIndex = 10
        Me.cb_ImportAustritt.Text = "Ausgetretene Mitglieder importieren"
        Me.cb_ImportAustritt.UseVisualStyleBackColor = True
        '
        'cb_AsSubfolder
        '
        Me.cb_AsSubfolder.AutoSize = True
        Me.cb_AsSubfolder.Checked = True
        Me.cb_AsSubfolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_AsSubfolder.Location = New System.Drawing.Point(27, 105)
        Me.cb_AsSubfolder.Name = "cb_AsSubfolder"
        Me.cb_AsSubfolder.Size = New System.Drawing.Size(216, 17)
        Me.cb_AsSubfolder.TabIndex = 81
        Me.cb_AsSubfolder.Text = "Speichern als Unterordner von Kontakte"
        Me.cb_AsSubfolder.UseVisualStyleBackColor = True
        Me.cb_AsSubfolder.Visible = False
        '
        'frm_StartOutlookUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(671, 342)
        Me.Controls.Add(Me.myTabControl)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(800, 600)
        Me.MinimumSize = New System.Drawing.Size(360, 370)
        Me.Name = "frm_StartOutlookUpdate"
        Me.Text = "LORVEVIK-2-Outlook"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.myTabControl.ResumeLayout(False)
        Me.tp_Allgemein.ResumeLayout(False)
        Me.tp_Allgemein.PerformLayout()
        Me.gb_KontaktOrdner.ResumeLayout(False)
        Me.gb_KontaktOrdner.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tp_Optionen.ResumeLayout(False)
        Me.tp_Optionen.PerformLayout()
        Me.gb_Verteiler.ResumeLayout(False)
        Me.gb_Verteiler.PerformLayout()
        CType(Me.pb_info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents tspgb_Load As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tslbl_Status As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtrasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateSuchenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents myTabControl As System.Windows.Forms.TabControl
    Friend WithEvents tp_Allgemein As System.Windows.Forms.TabPage
    Friend WithEvents txt_Mandant As System.Windows.Forms.TextBox
    Friend WithEvents lbl_VersionAblauf As System.Windows.Forms.Label
    Friend WithEvents txt_Anzahl As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMandantkennung As System.Windows.Forms.TextBox
    Friend WithEvents btn_Update As System.Windows.Forms.Button
    Friend WithEvents gb_KontaktOrdner As System.Windows.Forms.GroupBox
    Friend WithEvents rb_StandartKOrdner As System.Windows.Forms.RadioButton
    Friend WithEvents rb_UserDefOrdner As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_KontOrdner As System.Windows.Forms.Label
    Friend WithEvents txt_benutzerDefOrdner As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btn_Abort As System.Windows.Forms.Button
    Friend WithEvents tp_Optionen As System.Windows.Forms.TabPage
    Friend WithEvents gb_Verteiler As System.Windows.Forms.GroupBox
    Friend WithEvents ckb_Verteilerlisten As System.Windows.Forms.CheckBox
    Friend WithEvents ckb_neuVerteiler As System.Windows.Forms.CheckBox
    Friend WithEvents pb_info As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_infotext As System.Windows.Forms.Label
    Friend WithEvents ckb_TelMailContact As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cb_austrittInVerteiler As System.Windows.Forms.CheckBox
    Friend WithEvents cb_ImportAustritt As System.Windows.Forms.CheckBox
    Friend WithEvents cb_AsSubfolder As System.Windows.Forms.CheckBox

End Class
