' Stand-in für eine Installation von LORVEVIK-Verein, dem Programm, aus dessen Dateien SolsaLin
' liest. Es schreibt aus einer Textdatei (Beispiel.txt) den Registry-Schlüssel
' HKLM\Software\Example Vendor\LORVEVIK-Verein <Ziffer> mit Application_Path, die v-2000.ini mit
' dem Datenpfad und je Mandant <KRZ>pool.dat (Abteilungen) und <KRZ>mitgl.dat (Mitglieder).
' Aufruf: mono LorvevikVerein.exe <Textdatei> <Zielordner>
Public Module Installation

    Private Const Kopf As Integer = 128
    Private Const PoolSatz As Integer = 1502
    Private Const MitglSatz As Integer = 3202

    Public Sub Main(ByVal args() As String)
        Schreiben(args(0), args(1))
        Console.WriteLine("LORVEVIK-Verein-Installation geschrieben: " & IO.Path.GetFullPath(args(1)))
    End Sub

    Public Sub Schreiben(ByVal Eingabe As String, ByVal Ziel As String)
        Ziel = IO.Path.GetFullPath(Ziel)
        Dim Daten As String = IO.Path.Combine(Ziel, "Daten")
        Dim Pool As IO.FileStream = Nothing
        Dim Mitgl As IO.FileStream = Nothing
        IO.Directory.CreateDirectory(Daten)
        IO.File.WriteAllLines(IO.Path.Combine(Ziel, "v-2000.ini"), {"[Allgemein]", "Version=2000", "[Datenbereich]", "Pfad=" & Daten})

        For Each zeile As String In IO.File.ReadAllLines(Eingabe)
            If zeile.Trim = "" OrElse zeile.StartsWith("#") Then Continue For
            Dim f() As String = zeile.Split(";"c)
            Select Case f(0)
                Case "Version"
                    Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Example Vendor\LORVEVIK-Verein " & f(1)) _
                        .SetValue("Application_Path", Ziel & IO.Path.DirectorySeparatorChar)
                Case "Mandant"
                    If Pool IsNot Nothing Then Pool.Close() : Mitgl.Close()
                    Dim Ordner As String = IO.Path.Combine(Daten, f(1))
                    IO.Directory.CreateDirectory(Ordner)
                    Pool = Datei(IO.Path.Combine(Ordner, f(1).ToUpper & "pool.dat"))
                    Mitgl = Datei(IO.Path.Combine(Ordner, f(1).ToUpper & "mitgl.dat"))
                Case "Abteilung", "Gelöscht"
                    ' Satzart "bt" ab Stelle 4, Nummer ab 6, Name ab 8; gelöschte Blöcke stehen hinter 4C 80
                    Dim Satz As Char() = Leer(PoolSatz)
                    Setzen(Satz, 4, 2, "bt")
                    Setzen(Satz, 6, 2, f(1))
                    Setzen(Satz, 8, 25, f(2))
                    Pool.Write(If(f(0) = "Gelöscht", New Byte() {&H4C, &H80}, New Byte() {&H20, &H20}), 0, 2)
                    Bytes(Pool, Satz)
                Case "Mitglied"
                    Mitgl.Write(New Byte() {&H4C, &H80}, 0, 2)
                    Bytes(Mitgl, MitgliedSatz(f))
                Case Else
                    Throw New FormatException("Unbekannte Zeile: " & zeile)
            End Select
        Next
        If Pool IsNot Nothing Then Pool.Close() : Mitgl.Close()
    End Sub

    ' Felder an den Stellen, die SolsaLin liest (Speichern_Mitgl_DS)
    Private Function MitgliedSatz(ByVal f() As String) As Char()
        Dim Satz As Char() = Leer(MitglSatz)
        Setzen(Satz, 1, 10, f(1))       ' Mitgliedsnummer
        Setzen(Satz, 11, 15, f(1))      ' UID
        Setzen(Satz, 61, 35, f(2))      ' Vorname
        Setzen(Satz, 96, 35, f(3))      ' Nachname
        Setzen(Satz, 166, 35, f(4))     ' Straße
        Setzen(Satz, 201, 5, f(5))      ' PLZ
        Setzen(Satz, 206, 35, f(6))     ' Ort
        Setzen(Satz, 307, 10, f(7))     ' Geburtsdatum TT.MM.JJJJ
        Setzen(Satz, 321, 15, f(8))     ' Telefon privat
        Setzen(Satz, 336, 15, f(9))     ' Telefon dienstlich
        Setzen(Satz, 351, 15, f(10))    ' Fax
        Setzen(Satz, 432, 10, f(11))    ' Austritt TT.MM.JJJJ
        Dim Abteilungen() As String = f(15).Split(","c)
        For i As Integer = 0 To Math.Min(Abteilungen.Length, 7) - 1
            Setzen(Satz, 551 + 28 * i, 2, Abteilungen(i).Trim)
        Next
        Setzen(Satz, 1304, 15, f(12))   ' Handy
        Setzen(Satz, 1334, 50, f(13))   ' Email
        Setzen(Satz, 1384, 50, f(14))   ' Homepage
        Return Satz
    End Function

    Private Function Datei(ByVal Pfad As String) As IO.FileStream
        Dim fs As IO.FileStream = IO.File.Create(Pfad)
        fs.Write(New Byte(Kopf - 1) {}, 0, Kopf)
        Return fs
    End Function

    Private Function Leer(ByVal Laenge As Integer) As Char()
        Return New String(" "c, Laenge).ToCharArray
    End Function

    Private Sub Setzen(ByVal Satz As Char(), ByVal Stelle As Integer, ByVal Laenge As Integer, ByVal Wert As String)
        Wert.Substring(0, Math.Min(Wert.Length, Laenge)).CopyTo(0, Satz, Stelle - 1, Math.Min(Wert.Length, Laenge))
    End Sub

    ' SolsaLin liest mit Encoding.Default und zählt Zeichen: die Zeichen stehen an ihren Stellen,
    ' die Satzlänge in Bytes bleibt gleich (Umlaute kürzen die Leerstellen am Ende)
    Private Sub Bytes(ByVal fs As IO.FileStream, ByVal Satz As Char())
        Dim b() As Byte = Text.Encoding.Default.GetBytes(New String(Satz).TrimEnd)
        Dim Laenge As Integer = b.Length
        Array.Resize(b, Satz.Length)
        For i As Integer = Laenge To b.Length - 1
            b(i) = &H20
        Next
        fs.Write(b, 0, b.Length)
    End Sub

End Module
