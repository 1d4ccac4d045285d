Partial Class frm_StartOutlookUpdate

    ' Verbindungen für Lesen_Mitglieder: cn schreibt die Mitglieder, conn dient Find_ID
    Private cn As New OleDb.OleDbConnection
    Private conn As New OleDb.OleDbConnection
    ' Mitgliedsnummer und "Nachname, Vorname" des zuletzt gelesenen Mitglieds
    Private sAkt_M_Info(1) As String

    ''' <summary>
    ''' Richtet cn auf die Arbeitsdatenbank Sync.icx im Temp-Ordner aus.
    ''' </summary>
    Private Sub DatasetEinstellen()
        cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + IO.Path.GetTempPath & "\" & strSyncDB + ";Persist Security Info=True;Jet OLEDB:Database Password=YOUR_DB_PASSWORD"
    End Sub

    ''' <summary>
    ''' Liefert IDFeld der Zeile aus Tabelle, deren genannte Felder die Werte haben (ein Feld ""
    ''' zählt nicht), sonst Vorgabe.
    ''' </summary>
    Private Function Find_ID(ByVal IDFeld As String, ByVal Tabelle As String, ByVal Feld1 As String, ByVal Wert1 As Object,
                             ByVal Feld2 As String, ByVal Wert2 As Object, ByVal Feld3 As String, ByVal Wert3 As Object,
                             ByVal Vorgabe As Long) As Long
        Dim Felder() As String = {Feld1, Feld2, Feld3}
        Dim Werte() As Object = {Wert1, Wert2, Wert3}
        Dim sSQL As String = "SELECT " & IDFeld & " FROM " & Tabelle
        Dim sVerbinder As String = " WHERE "
        Dim FindCmd As New OleDb.OleDbCommand("", conn)

        For i As Integer = 0 To 2
            If Felder(i) <> "" Then
                sSQL &= sVerbinder & Felder(i) & " = ?"
                FindCmd.Parameters.AddWithValue("@" & Felder(i), Werte(i))
                sVerbinder = " AND "
            End If
        Next
        FindCmd.CommandText = sSQL

        Dim Ergebnis As Object = FindCmd.ExecuteScalar()
        If Ergebnis Is Nothing OrElse IsDBNull(Ergebnis) Then Return Vorgabe
        Return CLng(Ergebnis)
    End Function

    ''' <summary>
    ''' Datum eines Feldes "TT.MM.JJJJ"; leer oder ungültig gibt 31.12.1899 (kein Datum).
    ''' </summary>
    Private Function String_TO_Datum(ByVal sDatum As String) As DateTime
        Dim Datum As DateTime
        If DateTime.TryParseExact(Trim(sDatum), "dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Datum) Then
            Return Datum
        End If
        Return New DateTime(1899, 12, 31)
    End Function

    ''' <summary>
    ''' Datum für das INSERT in tbl_Mitglied, in Hochkommas wie der Austritt daneben.
    ''' </summary>
    Private Function ddatum(ByVal Datum As DateTime) As String
        Return "'" & Datum & "'"
    End Function

End Class
