Public Class LorvevikTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Schliessen()
    End Sub

    <Fact>
    Public Sub Mandanten_und_ihre_Dateien_aus_der_Installation()
        Installieren(dazu:={"Mandant;DEF"})
        Dim daten As String = Path.Combine(Installation, "Daten")
        Dim mandanten As String() = CType(Class_LORVEVIKImport.showMandanten(), String())
        Assert.Equal({Path.Combine(daten, "ABC"), Path.Combine(daten, "DEF")}, mandanten.OrderBy(Function(m) m))

        Assert.True(New Class_PoolImport("ABC").PoolExists() And New Class_MitglImport("ABC").MitglExists())
        Assert.False(New Class_PoolImport("QQQ").PoolExists() Or New Class_MitglImport("QQQ").MitglExists())

        ' ohne v-2000.ini gibt es keinen Datenpfad, und die Datei wird nicht angelegt
        File.Delete(Path.Combine(Installation, "v-2000.ini"))
        Assert.False(New Class_PoolImport("ABC").PoolExists())
        Assert.False(File.Exists(Path.Combine(Installation, "v-2000.ini")))
    End Sub

    <Fact>
    Public Sub Uebersprungene_Bloecke_zaehlen_nicht_auch_am_Dateiende()
        ' die Pool-Datei endet mit einem Block hinter 4C 80
        Installieren(dazu:={"Gelöscht;08;Tennis"})
        ' in der Mitgliedsdatei stehen der dritte und der letzte Satz hinter 4C 20: nur ein Byte passt
        Dim datei As String = Path.Combine(Installation, "Daten", "ABC", "ABCmitgl.dat")
        Dim bytes() As Byte = File.ReadAllBytes(datei)
        bytes(128 + 2 * 3204 + 1) = &H20
        bytes(bytes.Length - 3204 + 1) = &H20
        File.WriteAllBytes(datei, bytes)
        ' die Leser fragen das Hauptfenster nach Abbruch und Registrierung
        Hauptfenster()

        Dim mitgl As New Class_MitglImport("ABC")
        mitgl.openMitgl()
        Assert.Equal(16, mitgl.MitglLength())
        mitgl.closeMitgl()

        Dim pool As New Class_PoolImport("ABC")
        pool.openPool()
        For i As Integer = 1 To 4
            Assert.Equal("bt", Mid(pool.ReadPool(), 4, 2))
        Next
        Assert.Equal("bmpEOFbmp", pool.ReadPool())
        pool.closePool()
    End Sub

End Class
