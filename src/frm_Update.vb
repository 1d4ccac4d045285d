Public Class frm_Update

    Private _Caller As UpdateCaller

    ''' <summary>
    ''' Die Suche startet erst, wenn das Fenster gezeigt wird; Hilfe nutzt die Standardinstanz nur
    ''' als Elternfenster der Hilfe.
    ''' </summary>
    Private Sub frm_Update_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        _Caller = New UpdateCaller(Me, My.Settings.UpdateURL)
        _Caller.Check4Update()
    End Sub

End Class
