''' <summary>
''' Shows that an update is available, downloads it through the assigned Updater and then launches
''' the downloaded file. On load, the texts are filled from ProgramName and ProgramVersionText, and
''' the save dialog is set up from the updater's build name and extension, so the Updater property
''' must be set before the form loads. Install subscribes to the updater's progress and completion
''' events and starts an asynchronous download into a fresh temp path. DownloadComplete either moves
''' that file to the location the user chose or deletes it, and then reduces the form to a single OK
''' button. OK starts the file and ends the process on success, or closes with Abort otherwise.
''' </summary>
Public Class UpdateDialog

    Private _ProgramName As String
    Private _ProgramVersionText As String
    Private _InfoLinkURL As String
    Private _ProgramUpdater As Updater

    ''' <summary>
    ''' Set only by DownloadComplete and read by OKButton_Click to decide between launching the
    ''' installer and returning Abort.
    ''' </summary>
    Private _downladsuccess As Boolean
    Private _SFD As New SaveFileDialog
    ''' <summary>
    ''' Path the updater downloads into; in save-as mode it is later moved to the chosen file name,
    ''' otherwise it is the file that gets launched.
    ''' </summary>
    Private _tempfile As String
    ''' <summary>
    ''' When True, the user picks the destination file before the download starts; when False, the
    ''' build is run straight from the temp folder.
    ''' </summary>
    Private _SaveAsDialog As Boolean
    Private _OptionDialog As Form

    ''' <summary>
    ''' Public so the caller can replace the German defaults before showing the form; the token
    ''' &lt;PROGRAMNAME&gt; is replaced with ProgramName wherever these texts are used.
    ''' </summary>
    Public Text_Application As String = "Anwendung"
    Public Text_Cancel As String = "Abbrechen"
    Public Text_NewVersionAvailable As String = "Eine neuere Version von <PROGRAMNAME> steht zur Verfügung. Klicken Sie auf die Schaltfläche 'Installieren' um das Update herunterzuladen und zu installieren."
    Public Text_UpdateIsLoading As String = "Das Update für <PROGRAMNAME> wird heruntergeladen."
    Public Text_ExitAndInstall As String = "Um das Update zu installieren muss <PROGRAMNAME> beendet werden. Klicken Sie auf 'OK' um die Installation zu beginnen."
    Public Text_DownloadCanceled As String = "Der Download von <PROGRAMNAME> wurde abgebrochen, bitte versuchen Sie es später erneut."
    Public Text_NoNewVersionAvailable As String = "Es ist keine neue Version verfügbar."
    Public Text_UpdateServerNotAvailable As String = "Der Update-Server konnte nicht erreicht werden. Bitte versuchen Sie es später noch einmal."

#Region " Eigenschaften "

#Region " ProgramName "
    Public Property ProgramName() As String
        Get
            Return _ProgramName
        End Get
        Set(ByVal Value As String)
            _ProgramName = Value
        End Set
    End Property
#End Region

#Region " ProgramVersionText "
    Public Property ProgramVersionText() As String
        Get
            Return _ProgramVersionText
        End Get
        Set(ByVal Value As String)
            _ProgramVersionText = Value
        End Set
    End Property
#End Region

#Region " InfoLinkURL "
    Public Property InfoLinkURL() As String
        Get
            Return _InfoLinkURL
        End Get
        Set(ByVal Value As String)
            _InfoLinkURL = Value
        End Set
    End Property
#End Region

#Region " InfoLink "
    ''' <summary>
    ''' Has no backing field; it reads and writes the label's visibility directly, so the value
    ''' lives on the control.
    ''' </summary>
    Public Property InfoLink() As Boolean
        Get
            Return InfoLinkLabel.Visible
        End Get
        Set(ByVal Value As Boolean)
            InfoLinkLabel.Visible = Value
        End Set
    End Property
#End Region

#Region " ProgramUpdater "
    Public Property Updater() As Updater
        Get
            Return _ProgramUpdater
        End Get
        Set(ByVal Value As Updater)
            _ProgramUpdater = Value
        End Set
    End Property
#End Region

#Region " OptionDialog "
    Public Property OptionDialog() As Form
        Get
            Return _OptionDialog
        End Get
        Set(ByVal value As Form)
            _OptionDialog = value
        End Set
    End Property
#End Region

#Region " SaveAsDialog "
    Public Property SaveAsDialog() As Boolean
        Get
            Return _SaveAsDialog
        End Get
        Set(ByVal value As Boolean)
            _SaveAsDialog = value
        End Set
    End Property
#End Region

#End Region

    Private Sub UpdateDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Initialise()
    End Sub

    Private Sub Initialise()
        Label1.Text = Text_NewVersionAvailable.Replace("<PROGRAMNAME>", _ProgramName)
        ProgramVersionNameLabel.Text = _ProgramVersionText
        DownloadPercentageLabel.Visible = False
        DownloadProgressBar.Visible = False
        InstallButton.Visible = True

        ' Reads from _ProgramUpdater without a check, so loading the form with no Updater assigned
        ' throws here.
        _SFD.DefaultExt = _ProgramUpdater.BuildFileExtention
        _SFD.FileName = _ProgramUpdater.BuildFileName
        _SFD.Filter = Text_Application & " (*.exe)|*" & _ProgramUpdater.BuildFileExtention
        ' Overwrites the filter from the previous line. For an extension of ".exe" the result is
        ' "Anwendung (*.exe)|*.exe".
        _SFD.Filter = Text_Application & " (*" & _ProgramUpdater.BuildFileExtention & ")|*" & _ProgramUpdater.BuildFileExtention
    End Sub

    Private Sub OptionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The option dialog is shown modally only when one was assigned; any exception it
            ' raises is swallowed.
            If _OptionDialog IsNot Nothing Then
                _OptionDialog.ShowDialog(Me)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' While a download is running, Cancel only asks the updater to stop and leaves this dialog
        ' open; otherwise it closes this dialog and the frm_Update form.
        If _ProgramUpdater.IsBusy Then
            _ProgramUpdater.CancelDownload()
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
            frm_Update.Close()
        End If
    End Sub

    Private Sub InfoLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles InfoLinkLabel.LinkClicked
        Try
            ' Opens the Homepage setting through the shell; failures such as an empty or invalid
            ' setting are ignored.
            Process.Start(My.Settings.Homepage)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Install_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InstallButton.Click
        AddHandler _ProgramUpdater.DownloadProgressChanged, New Updater.DownloadProgressChangedEventHandler(AddressOf DownloadProgressChanged)
        AddHandler _ProgramUpdater.DownloadFileCompleted, New Updater.DownloadFileCompletedEventHandler(AddressOf DownloadComplete)
        InstallButton.Visible = False
        DownloadProgressBar.Visible = True
        DownloadPercentageLabel.Visible = True
        DownloadPercentageLabel.Text = "0%"

        Cancel_Button.Text = Text_Cancel

        ' Even in save-as mode the download goes to a temp file first, so an existing file at the
        ' chosen location is replaced only after a complete download.
        If _SaveAsDialog Then
            If _SFD.ShowDialog = DialogResult.OK Then
                Label1.Text = Text_UpdateIsLoading.Replace("<PROGRAMNAME>", _ProgramName)
                _tempfile = GetRandomTempFile()

                _ProgramUpdater.DownloadBuildAsync(_tempfile)
            Else
                DownloadProgressBar.Visible = False
                DownloadPercentageLabel.Visible = False
                DownloadPercentageLabel.Text = ""
                Me.Close()
            End If
        Else
            Label1.Text = Text_UpdateIsLoading.Replace("<PROGRAMNAME>", _ProgramName)
            ' Appends the build extension to the random name, so Process.Start in OKButton_Click
            ' opens the file by its type.
            _tempfile = GetRandomTempFile() & _ProgramUpdater.BuildFileExtention
            _ProgramUpdater.DownloadBuildAsync(_tempfile)
        End If
    End Sub

    Private Sub DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        ' ProgressPercentage runs from 0 to 100, which matches the progress bar's default range.
        DownloadProgressBar.Value = e.ProgressPercentage
        DownloadPercentageLabel.Text = e.ProgressPercentage.ToString & "%"
    End Sub

    Private Sub DownloadComplete(ByVal sender As Object, ByVal success As Boolean)
        If success Then
            If _SaveAsDialog Then
                Try
                    ' The target is deleted first because File.Move throws when the destination
                    ' already exists; File.Delete does not throw for a missing file.
                    IO.File.Delete(_SFD.FileName)
                    IO.File.Move(_tempfile, _SFD.FileName)
                Catch ex As Exception
                    MsgBox(ex.Message & vbNewLine & ex.StackTrace, MsgBoxStyle.Exclamation)
                    ' am gewählten Ort liegt nichts zum Installieren: wie ein fehlgeschlagener Download
                    DownloadComplete(sender, False)
                    ' Leaving here keeps the success UI below from overwriting the failure text
                    ' that the recursive call has just shown.
                    Exit Sub
                End Try
            End If

            Label1.Text = Text_ExitAndInstall.Replace("<PROGRAMNAME>", _ProgramName)
            ' Both outcomes shrink the form to 160 pixels, hide the progress controls and Cancel,
            ' and make OK the accept button so that Enter confirms.
            Me.Height = 160
            SeparatorLabel.Visible = False
            DownloadProgressBar.Visible = False
            DownloadPercentageLabel.Visible = False
            Cancel_Button.Visible = False
            OKButton.Visible = True
            Me.AcceptButton = OKButton
            _downladsuccess = True
        Else
            Try
                ' Errors are ignored, for example when the temp file was never created or has
                ' already been moved.
                IO.File.Delete(_tempfile)
            Catch ex As Exception

            End Try
            _downladsuccess = False
            Label1.Text = Text_DownloadCanceled.Replace("<PROGRAMNAME>", _ProgramName)
            Me.Height = 160
            SeparatorLabel.Visible = False
            DownloadProgressBar.Visible = False
            DownloadPercentageLabel.Visible = False
            Cancel_Button.Visible = False
            OKButton.Visible = True
            Me.AcceptButton = OKButton
        End If
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' On success the downloaded build is started, and End then stops the whole process at
        ' once, as the ExitAndInstall text tells the user.
        If _downladsuccess Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            If _SaveAsDialog Then
                Process.Start(_SFD.FileName)
            Else
                Process.Start(_tempfile)
            End If
            Me.Close()
            End
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds names of the form tempfolder plus random name and loops until no file with that exact
    ''' path exists; the extension appended in Install_Click is not part of this check.
    ''' </summary>
    Private Function GetRandomTempFile() As String
        Dim tempfile As String
        Do
            tempfile = IO.Path.GetTempPath & IO.Path.GetRandomFileName()
        Loop Until Not IO.File.Exists(tempfile)
        Return tempfile
    End Function

End Class
