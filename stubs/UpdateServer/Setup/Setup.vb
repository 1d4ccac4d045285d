' Stand-in für das Setup einer neuen SolsaLin-Version: installiert nichts, meldet nur seinen Start.
Public Module Setup

    Public Sub Main()
        MsgBox("Stand-in für das Setup von SolsaLin: hier würde die neue Version installiert.", MsgBoxStyle.Information, "SolsaLin Setup")
    End Sub

End Module
