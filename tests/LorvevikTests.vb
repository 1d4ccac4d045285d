Public Class LorvevikTests

    <Fact>
    Public Sub Mandanten_und_ihre_Dateien_aus_der_Installation()
        Installieren(dazu:={"Mandant;DEF"})
        Dim daten As String = Path.Combine(Installation, "Daten")
        Dim mandanten As String() = CType(Class_LORVEVIKImport.showMandanten(), String())
        Assert.Equal({Path.Combine(daten, "ABC"), Path.Combine(daten, "DEF")}, mandanten.OrderBy(Function(m) m))

        Assert.True(New Class_PoolImport("ABC").PoolExists() And New Class_MitglImport("ABC").MitglExists())
        Assert.False(New Class_PoolImport("QQQ").PoolExists() Or New Class_MitglImport("QQQ").MitglExists())
    End Sub

End Class
