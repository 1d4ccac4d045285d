''' <summary>
''' Reads member records from the mandant's mitgl.dat under the data path as fixed-size byte blocks.
''' After a 128-byte head, each entry is a two-byte marker followed by a 3202-byte block, and only
''' blocks behind the marker 4C 80 count as records; all others are skipped. openMitgl must succeed
''' first; otherwise ReadMitgl returns "bmpFNObmp" and MitglLength returns 0. MitglLength walks the
''' file and then closes and reopens it, so it belongs before the first ReadMitgl, whose pos counter
''' decides whether the head is skipped. Both methods stop early once
''' frm_StartOutlookUpdate.letItRun is False, and without IsRegist fewer records are read.
''' </summary>
Public Class Class_MitglImport
    Inherits Class_LORVEVIKImport

    ' stream to conect to the legacy data
    Dim mitglStream As System.IO.FileStream
    ' position in the stream
    Dim pos As Integer = 0
    ' stream is opened successfully
    Dim mitglOpen As Boolean = False

    Public Sub New(ByVal krzl As String)
        MyBase.new(krzl)
    End Sub

    Public Function MitglExists() As Boolean
        Dim MitglPath As String = getDataPathFromIni(getIniPathFromRegistry)
        Return System.IO.File.Exists(MitglPath & "\" & mandant & "\" & mandant.ToUpper & "mitgl.dat")
    End Function
    ' open #1: Open mandant\mandant.ToUpper & mitgl.dat For Input As #1
    Public Sub openMitgl()
        Dim MitglPath As String = getDataPathFromIni(getIniPathFromRegistry)

        Try
            ' Any failure to open is swallowed and leaves mitglOpen False, which the reading
            ' methods then check.
            mitglStream = System.IO.File.OpenRead(MitglPath & "\" & mandant & "\" & mandant.ToUpper & "mitgl.dat")
            mitglOpen = True
        Catch ex As Exception
        End Try
    End Sub
    ' close #1
    Public Sub closeMitgl()
        If mitglOpen = True Then
            mitglStream.Close()
            mitglOpen = False
        End If
    End Sub

    Public Function MitglLength()
        Dim dataRead() As Byte
        Dim readCount As Integer
        Dim counter As Integer = 0

        If mitglOpen = True Then
            ' An upper bound of 3201 makes a 3202-byte buffer, the size of one record block.
            ReDim dataRead(3201)
            Array.Clear(dataRead, 0, dataRead.Length)

            ' filehead
            If counter = 0 Then
                ' counter is still 0 here, so the 128-byte head is always skipped.
                Call mitglStream.Read(dataRead, 0, 128)
            End If

            Array.Clear(dataRead, 0, dataRead.Length)

            ' Each pass consumes one two-byte marker and its block; the loop ends when no marker
            ' bytes remain.
            While mitglStream.Read(dataRead, 0, 2) > 0
                ' register test
                If counter = 14 And Not frm_StartOutlookUpdate.IsRegist Then
                    ' Without registration, counting stops once 14 records have been counted.
                    Exit While
                End If
                If frm_StartOutlookUpdate.letItRun = False Then
                    ' user abort
                    frm_StartOutlookUpdate.Abort()
                    Exit Function
                End If

                ' read dataset: like ReadMitgl, every block not behind 4C 80 is skipped, and a file
                ' that ends after such a block has no record left to count
                readCount = 1
                ' Each skipped entry costs a full block read plus the next two-byte marker;
                ' readCount starts at 1 only so that the loop can be entered.
                While (&H4C <> dataRead(0) Or &H80 <> dataRead(1)) And readCount > 0
                    Call Array.Clear(dataRead, 0, dataRead.Length)
                    readCount = mitglStream.Read(dataRead, 0, dataRead.Length)
                    Call Array.Clear(dataRead, 0, dataRead.Length)
                    readCount = mitglStream.Read(dataRead, 0, 2)
                End While
                Call Array.Clear(dataRead, 0, dataRead.Length)
                Call mitglStream.Read(dataRead, 0, dataRead.Length)
                ' readCount comes from the last marker read, so a file that ends during a skip
                ' adds nothing; e.g. markers 4C 80, then 00 00 with its block, then the end of the
                ' file give a count of 1.
                If readCount > 0 Then counter += 1
            End While

            ' Reopening rewinds to offset 0 but leaves pos unchanged, so ReadMitgl skips the head
            ' again only while pos is still 0.
            closeMitgl()
            openMitgl()

        End If
        Return counter
    End Function

    Public Function ReadMitgl()
        Dim dataRead() As Byte
        Dim returnString As String
        Dim eof As Boolean = False

        ' Without registration, only calls made while pos is at most 14 read a record, so at most
        ' 15 records are returned and later calls get "bmpEOFbmp".
        If Not frm_StartOutlookUpdate.IsRegist Then
            If pos <= 14 Then
                If mitglOpen = True Then
                    ReDim dataRead(3201)
                    Array.Clear(dataRead, 0, dataRead.Length)

                    ' filehead
                    If pos = 0 Then
                        Call mitglStream.Read(dataRead, 0, 128)
                    End If

                    Array.Clear(dataRead, 0, dataRead.Length)
                    If mitglStream.Read(dataRead, 0, 2) > 0 Then
                        ' read dataset
                        While (&H4C <> dataRead(0) Or &H80 <> dataRead(1)) And Not eof
                            If frm_StartOutlookUpdate.letItRun = False Then
                                ' user abort
                                frm_StartOutlookUpdate.Abort()
                                Exit Function
                            End If
                            Call Array.Clear(dataRead, 0, dataRead.Length)
                            Call mitglStream.Read(dataRead, 0, dataRead.Length)
                            Call Array.Clear(dataRead, 0, dataRead.Length)
                            ' A missing marker after a skipped block means the end of the file;
                            ' eof ends the loop and prevents the final block read.
                            If mitglStream.Read(dataRead, 0, 2) <= 0 Then
                                eof = True
                                returnString = "bmpEOFbmp"
                            End If
                        End While
                        If Not eof Then
                            Call Array.Clear(dataRead, 0, dataRead.Length)
                            Call mitglStream.Read(dataRead, 0, dataRead.Length)
                            ' The whole 3202-byte buffer is decoded with Encoding.Default,
                            ' including the zero bytes left after a short read.
                            returnString = System.Text.Encoding.Default.GetString(dataRead)
                            pos += 1
                        End If
                    Else
                        returnString = "bmpEOFbmp"
                    End If
                Else
                    returnString = "bmpFNObmp"
                End If
            Else
                returnString = "bmpEOFbmp"
            End If
        Else
            ' Registered branch: reads the same way as above, with no limit on pos.
            If mitglOpen = True Then
                ReDim dataRead(3201)
                Array.Clear(dataRead, 0, dataRead.Length)

                ' filehead
                If pos = 0 Then
                    Call mitglStream.Read(dataRead, 0, 128)
                End If

                Array.Clear(dataRead, 0, dataRead.Length)
                If mitglStream.Read(dataRead, 0, 2) > 0 Then
                    ' read dataset
                    While (&H4C <> dataRead(0) Or &H80 <> dataRead(1)) And Not eof
                        If frm_StartOutlookUpdate.letItRun = False Then
                            ' user abort
                            frm_StartOutlookUpdate.Abort()
                            Exit Function
                        End If
                        Call Array.Clear(dataRead, 0, dataRead.Length)
                        Call mitglStream.Read(dataRead, 0, dataRead.Length)
                        Call Array.Clear(dataRead, 0, dataRead.Length)
                        If mitglStream.Read(dataRead, 0, 2) <= 0 Then
                            eof = True
                            returnString = "bmpEOFbmp"
                        End If
                    End While
                    If Not eof Then
                        Call Array.Clear(dataRead, 0, dataRead.Length)
                        Call mitglStream.Read(dataRead, 0, dataRead.Length)
                        returnString = System.Text.Encoding.Default.GetString(dataRead)
                        pos += 1
                    End If
                Else
                    returnString = "bmpEOFbmp"
                End If
            Else
                returnString = "bmpFNObmp"
            End If
        End If
        Return returnString
    End Function

End Class
