' Finds the program's data folders from outside the program: a registry key gives an install
' folder, the v-2000.ini file there gives a data path, and the subfolders of that path with
' three-character names are the mandanten. The shared functions chain in that order, as
' showMandanten shows. A missing registry key, registry value or ini file yields an empty string
' rather than an exception. Instances keep only the mandant short name, which subclasses use to
' build file paths under the data path.
Imports System.IO

Public Class Class_LORVEVIKImport
    ''' <summary>
    ''' Subclasses use it both as a folder name and as an upper-cased file-name prefix, e.g. "abc"
    ''' gives abc\ABCmitgl.dat.
    ''' </summary>
    Protected mandant As String
    Public Sub New(ByVal krzl As String)
        mandant = krzl
    End Sub

    Friend Shared Function getIniPathFromRegistry() As String
        Try
            Dim sKey As Microsoft.Win32.RegistryKey
            Dim keypath As String
            Dim keyname(), fullkeyname As String
            Dim count As Integer

            ' test windows version
            Try
                ' OpenSubKey returns Nothing for a missing key, so GetSubKeyNames throws and the
                ' Catch retries without Wow6432Node; if that also fails, the outer Catch handles
                ' it.
                sKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\Example Vendor")
                keypath = "Software\Wow6432Node\Example Vendor"
                keyname = sKey.GetSubKeyNames()
            Catch ex As Exception
                sKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Example Vendor")
                keypath = "Software\Example Vendor"
                keyname = sKey.GetSubKeyNames()
            End Try

            ' find the lorvevik-verein key in the registry
            count = sKey.GetSubKeyNames().Length

            ' Each match replaces the open key, so the last matching subkey wins; with no match,
            ' the value is read from the vendor key itself.
            For i As Integer = 0 To count - 1
                ' e.g. "LORVEVIK-Verein 5"; registry names are compared without regard to case
                If StrComp(Mid(keyname(i), 1, 15), "LORVEVIK-Verein", CompareMethod.Text) = 0 Then
                    If IsNumeric(Mid(keyname(i), 17, 1)) Then
                        fullkeyname = keypath & "\" & keyname(i)
                        sKey.Close()
                        sKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(fullkeyname)
                    End If
                End If
            Next

            ' A missing value makes ToString fail on Nothing, which the outer Catch turns into an
            ' empty string.
            keypath = sKey.GetValue("Application_Path").ToString
            sKey.Close()

            Return keypath
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Shared Function getDataPathFromIni(ByVal IniPath As String) As String
        Dim inistream As String = Nothing

        ' IniPath is joined without a separator, so it must already end with a backslash.
        Dim inifilepath As String = IniPath & "v-2000.ini"

        ' The ini file is only read: without one there is no data path, and none is created.
        If Not System.IO.File.Exists(inifilepath) Then Return ""
        Dim dataFile As System.IO.FileStream = New System.IO.FileStream(inifilepath, IO.FileMode.Open, IO.FileAccess.Read)
        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(dataFile)

        sr.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        ' searching for groupname
        While Not inistream = "[Datenbereich]" And Not sr.EndOfStream
            inistream = sr.ReadLine
        End While
        ' searching for Path
        Dim sectionName As String = ""
        ' Stops at a line starting with Pfad, at the next bracketed section header, or at the end
        ' of the file.
        While Not Mid(inistream, 1, 4) = "Pfad" And Not inistream = "[" & sectionName & "]" And Not sr.EndOfStream
            inistream = sr.ReadLine
            ' Mid throws on a negative length, so lines shorter than two characters get an empty
            ' name.
            If inistream.Length >= 2 Then
                sectionName = Mid(inistream, 2, inistream.Length - 2)
            Else
                sectionName = ""
            End If
        End While

        dataFile.Close()
        sr.Close()

        ' Drops the first five characters, e.g. "Pfad=D:\Daten" gives "D:\Daten".
        Return Mid(inistream, 6)
    End Function

    ' return the list of existing mandanten
    Public Shared Function getMandanten(ByVal dataPath) As System.Array
        Dim subdirs() As String = Nothing

        If System.IO.Directory.Exists(dataPath) Then
            subdirs = System.IO.Directory.GetDirectories(dataPath, "???")

            For cnt As Integer = 0 To subdirs.Length - 1
                ' The last three characters of the path include the backslash when the folder name
                ' is shorter than three characters, e.g. "D:\Daten\AB" gives "\AB"; that entry
                ' becomes an empty string but keeps its slot.
                If Mid(subdirs(cnt), subdirs(cnt).Length - 2, 3).ToUpper.Replace("\", "").Length < 3 Then
                    subdirs(cnt) = ""
                End If
            Next
        End If

        Return subdirs
    End Function

    ' show the list of existing mandanten
    Public Shared Function showMandanten() As System.Array
        ' An empty data path makes Directory.Exists false, so a failed lookup here returns
        ' Nothing.
        Return getMandanten(getDataPathFromIni(getIniPathFromRegistry))
    End Function

End Class
