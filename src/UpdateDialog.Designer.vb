<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateDialog))
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.InfoLinkLabel = New System.Windows.Forms.LinkLabel
        Me.Label2 = New System.Windows.Forms.Label
        Me.ProgramVersionNameLabel = New System.Windows.Forms.Label
        Me.InstallButton = New System.Windows.Forms.Button
        Me.SeparatorLabel = New System.Windows.Forms.Label
        Me.DownloadProgressBar = New System.Windows.Forms.ProgressBar
        Me.DownloadPercentageLabel = New System.Windows.Forms.Label
        Me.OKButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.Location = New System.Drawing.Point(232, 142)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(80, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Close"
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(300, 43)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Label1"
        '
        'InfoLinkLabel
        '
        Me.InfoLinkLabel.AutoSize = True
        Me.InfoLinkLabel.Location = New System.Drawing.Point(109, 76)
        Me.InfoLinkLabel.Name = "InfoLinkLabel"
        Me.InfoLinkLabel.Size = New System.Drawing.Size(99, 13)
        Me.InfoLinkLabel.TabIndex = 2
        Me.InfoLinkLabel.TabStop = True
        Me.InfoLinkLabel.Text = "More informations..."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(12, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "New Version: "
        '
        'ProgramVersionNameLabel
        '
        Me.ProgramVersionNameLabel.AutoSize = True
        Me.ProgramVersionNameLabel.Location = New System.Drawing.Point(109, 58)
        Me.ProgramVersionNameLabel.Name = "ProgramVersionNameLabel"
        Me.ProgramVersionNameLabel.Size = New System.Drawing.Size(39, 13)
        Me.ProgramVersionNameLabel.TabIndex = 4
        Me.ProgramVersionNameLabel.Text = "Label3"
        '
        'InstallButton
        '
        Me.InstallButton.Location = New System.Drawing.Point(12, 102)
        Me.InstallButton.Name = "InstallButton"
        Me.InstallButton.Size = New System.Drawing.Size(80, 23)
        Me.InstallButton.TabIndex = 5
        Me.InstallButton.Text = "Install..."
        Me.InstallButton.UseVisualStyleBackColor = True
        '
        'SeparatorLabel
        '
        Me.SeparatorLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SeparatorLabel.Location = New System.Drawing.Point(12, 134)
        Me.SeparatorLabel.Name = "SeparatorLabel"
        Me.SeparatorLabel.Size = New System.Drawing.Size(300, 1)
        Me.SeparatorLabel.TabIndex = 6
        '
        'DownloadProgressBar
        '
        Me.DownloadProgressBar.Location = New System.Drawing.Point(12, 102)
        Me.DownloadProgressBar.Name = "DownloadProgressBar"
        Me.DownloadProgressBar.Size = New System.Drawing.Size(261, 23)
        Me.DownloadProgressBar.TabIndex = 7
        '
        'DownloadPercentageLabel
        '
        Me.DownloadPercentageLabel.AutoSize = True
        Me.DownloadPercentageLabel.Location = New System.Drawing.Point(279, 107)
        Me.DownloadPercentageLabel.Name = "DownloadPercentageLabel"
        Me.DownloadPercentageLabel.Size = New System.Drawing.Size(33, 13)
        Me.DownloadPercentageLabel.TabIndex = 8
        Me.DownloadPercentageLabel.Text = "100%"
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(192, 142)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(120, 23)
        Me.OKButton.TabIndex = 9
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        Me.OKButton.Visible = False
        '
        'UpdateDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(324, 170)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.DownloadPercentageLabel)
        Me.Controls.Add(Me.SeparatorLabel)
        Me.Controls.Add(Me.InstallButton)
        Me.Controls.Add(Me.ProgramVersionNameLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.InfoLinkLabel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DownloadProgressBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdateDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ProgramName Update"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents InfoLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ProgramVersionNameLabel As System.Windows.Forms.Label
    Friend WithEvents InstallButton As System.Windows.Forms.Button
    Friend WithEvents SeparatorLabel As System.Windows.Forms.Label
    Friend WithEvents DownloadProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents DownloadPercentageLabel As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
End Class
