''' <summary>
''' On load it shows the application's title in the caption and a label and its version below; the
''' OK button just closes the form.
''' </summary>
Public Class frm_Info

    Private Sub frm_Info_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Titel und Version des Programms anzeigen
        Me.Text = "Info über " & My.Application.Info.Title
        lbl_Titel.Text = My.Application.Info.Title
        lbl_Version.Text = "Version " & My.Application.Info.Version.ToString
    End Sub

    Private Sub btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_OK.Click
        Me.Close()
    End Sub

End Class
