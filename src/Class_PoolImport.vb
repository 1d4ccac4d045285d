''' <summary>
''' Reads records from the mandant's pool.dat in the same way Class_MitglImport reads mitgl.dat: a
''' 128-byte head, then two-byte markers each followed by a 1502-byte block. The difference is that
''' blocks behind the marker 4C 80 are skipped rather than kept. openPool must succeed first, or
''' ReadPool returns "bmpFNObmp". Each ReadPool call returns one decoded block, or "bmpEOFbmp" at
''' the end of the file. getPoolPath builds the same file path without opening it.
''' </summary>
Public Class Class_PoolImport
    Inherits Class_LORVEVIKImport

    ' stream to conect to the legacy data
    Dim poolStream As System.IO.FileStream
    ' position in the stream
    Dim pos As Integer = 0
    ' stream is opened successfully
    Dim poolOpen As Boolean = False

    Public Sub New(ByVal krzl As String)
        MyBase.new(krzl)
    End Sub

    Public Function PoolExists() As Boolean
        Dim PoolPath As String = getDataPathFromIni(getIniPathFromRegistry)
        Return System.IO.File.Exists(PoolPath & "\" & mandant & "\" & mandant.ToUpper & "pool.dat")
    End Function
    ' open #1: Open mandant\mandant.ToUpper & pool.dat For Input As #1
    Public Sub openPool()
        Dim PoolPath As String = getDataPathFromIni(getIniPathFromRegistry)

        Try
            ' Open failures are swallowed and leave poolOpen False, which ReadPool reports as
            ' "bmpFNObmp".
            poolStream = System.IO.File.OpenRead(PoolPath & "\" & mandant & "\" & mandant.ToUpper & "pool.dat")
            poolOpen = True
        Catch ex As Exception
        End Try
    End Sub

    Public Function getPoolPath() As String
        Dim PoolPath As String = getDataPathFromIni(getIniPathFromRegistry)
        ' Mandant "abc" gives datapath\abc\ABCpool.dat, the same path openPool uses.
        PoolPath &= "\" & mandant & "\" & mandant.ToUpper & "pool.dat"

        Return PoolPath
    End Function

    ' close #1
    Public Sub closePool()
        If poolOpen = True Then
            poolStream.Close()
            poolOpen = False
        End If
    End Sub

    Public Function ReadPool()
        Dim dataRead() As Byte
        Dim returnString As String

        If poolOpen = True Then
            ReDim dataRead(1501)
            Array.Clear(dataRead, 0, dataRead.Length)

            ' filehead
            If pos = 0 Then
                ' The head is skipped only while pos is 0, i.e. before the first record has been
                ' returned.
                Call poolStream.Read(dataRead, 0, 128)
            End If

            Array.Clear(dataRead, 0, dataRead.Length)
            If poolStream.Read(dataRead, 0, 2) > 0 Then
                ' Unlike ReadMitgl, an entry is kept unless its marker is 4C 80; e.g. markers 4C
                ' 80 then 01 00 skip the first block and return the second.
                While &H4C = dataRead(0) And &H80 = dataRead(1)
                    If frm_StartOutlookUpdate.letItRun = False Then
                        ' user abort
                        frm_StartOutlookUpdate.Abort()
                        Exit Function
                    End If
                    Array.Clear(dataRead, 0, dataRead.Length)
                    Call poolStream.Read(dataRead, 0, dataRead.Length)
                    Array.Clear(dataRead, 0, dataRead.Length)
                    ' the file may end after a skipped block
                    If poolStream.Read(dataRead, 0, 2) <= 0 Then Return "bmpEOFbmp"
                End While

                Array.Clear(dataRead, 0, dataRead.Length)
                Call poolStream.Read(dataRead, 0, dataRead.Length)
                ' The full 1502-byte buffer is decoded with Encoding.Default, including any zero
                ' padding left after a short read.
                returnString = System.Text.Encoding.Default.GetString(dataRead)
                pos += 1
            Else
                returnString = "bmpEOFbmp"
            End If
        Else
            returnString = "bmpFNObmp"
        End If

        Return returnString
    End Function

End Class
