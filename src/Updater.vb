Imports System.IO
Imports System.Net
Imports System.Net.WebRequestMethods
Imports System.ComponentModel

''' <summary>
''' Reads a version file of the form "version;build URL", compares its version with the running
''' assembly's version, and can download the build file. _WebClient's events are relayed as this
''' class's own events.
''' </summary>
Public Class Updater

	Private _CurrentVersion As Version
	Private _InstalledVersion As Version

	Private _VersionFileURL As String
	Private _VersionFileContent As String
	Private _BuildURL As String

	''' <summary>
	''' WithEvents lets the Handles clauses below follow whichever WebClient is assigned. It stays
	''' Nothing until DownloadBuildAsync runs, and IsBusy reports False then.
	''' </summary>
	WithEvents _WebClient As WebClient

	''' <summary>
	''' Milliseconds that SearchUpdate sleeps before searching; 0 or less skips the wait.
	''' </summary>
	Private _Delay As Integer = 0

	Public Enum SearchResult As Integer
		No = 0
		Yes = 1
		Err = 3
	End Enum

	'Event
	Public Event DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
	Public Event DownloadFileCompleted(sender As Object, success As Boolean)

	'Eigenschaften
	Public Property CurrentVersion As Version
		Get
			Return _CurrentVersion
		End Get
		Set(value As Version)
			_CurrentVersion = value
		End Set
	End Property
	Public Property InstalledVersion As Version
		Get
			Return _InstalledVersion
		End Get
		Set(value As Version)
			_InstalledVersion = value
		End Set
	End Property
	Public Property VersionFileURL As String
		Get
			Return _VersionFileURL
		End Get
		Set(value As String)
			_VersionFileURL = value
		End Set
	End Property
	Public Property BuildURL As String
		Get
			Return _BuildURL
		End Get
		Set(value As String)
			_BuildURL = value
		End Set
	End Property
	Public ReadOnly Property BuildFileName As String
		Get
			' Takes the last "/" segment, e.g. "dl/files/setup.exe" gives "setup.exe". _BuildURL
			' is Nothing until a version file has been parsed, so reading this earlier throws.
			Dim array() As String = _BuildURL.Split("/")
			Return array(array.GetUpperBound(0))
		End Get
	End Property
	Public ReadOnly Property BuildFileExtention As String
		Get
			Dim array() As String = BuildFileName.Split(".")
			' Keeps only the part after the last dot: "setup.tar.gz" gives ".gz", and a name
			' without a dot, such as "setup", gives ".setup".
			Return "." & array(array.GetUpperBound(0))
		End Get
	End Property
	Public ReadOnly Property IsBusy As Boolean
		Get
			If _WebClient IsNot Nothing Then
				Return _WebClient.IsBusy
			Else
				Return False
			End If
		End Get
	End Property
	Public Property Delay As Integer
		Get
			Return _Delay
		End Get
		Set(value As Integer)
			_Delay = value
		End Set
	End Property

	'Konstruktor
	Public Sub New()
		_VersionFileURL = My.MySettings.Default.UpdateURL
		_InstalledVersion = My.Application.Info.Version
	End Sub
	Public Sub New(versionfileurl As String)
		_VersionFileURL = My.MySettings.Default.UpdateURL
		_InstalledVersion = My.Application.Info.Version
		' The settings value set above is replaced by the argument.
		_VersionFileURL = versionfileurl
	End Sub

	'Methoden

	Public Function SearchUpdate() As SearchResult
		If _Delay > 0 Then Threading.Thread.Sleep(_Delay)
		' A fixed, well-known host is probed first; if it cannot be reached, the version file is
		' never requested and the result is Err.
		If IsURLAvailable("http://www.w3.org") Then
			Try
				_VersionFileContent = ReadInternetFile(_VersionFileURL)
				ParseVersionFileContent()
				' Version compares component by component, so 1.2.10 is newer than 1.2.9; an equal
				' or older server version yields No.
				If _CurrentVersion > _InstalledVersion Then
					' Aktuelle Version steht auf dem Server zur Verfügung
					Return SearchResult.Yes
				Else
					Return SearchResult.No
				End If

			Catch ex As Exception
				' Download errors, a missing separator and an unparsable version string all end up
				' here as Err.
				Return SearchResult.Err
			End Try
		Else
			Return SearchResult.Err
		End If
	End Function

	Private Function IsURLAvailable(ByVal sURL As String) As Boolean
		Try
			Dim WebFile As System.Net.HttpWebRequest =
			   WebRequest.Create(sURL)

			With WebFile
				.Proxy = WebRequest.DefaultWebProxy
				.Credentials = CredentialCache.DefaultCredentials
			End With

			' GetResponse throws on network failures and on HTTP error statuses, which the Catch
			' turns into False. Closing the response frees the connection.
			Dim response As WebResponse = WebFile.GetResponse()

			response.Close()

			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	Private Function InternetAvailable() As Boolean
		If My.Computer.Network.IsAvailable Then
			Try
				' Ping waits 500 ms at most; no network adapter, an unanswered ping or a thrown
				' exception all give False.
				Return My.Computer.Network.Ping("www.w3.org", 500)
			Catch
				Return False
			End Try
		Else
			Return False
		End If
	End Function

	Private Function ReadInternetFile(url As String) As String
		'Liest die Daten von einer URL aus

		Dim request As WebRequest = WebRequest.Create(url)
		request.Method = "GET"

		' Using disposes both the reader and the response, even when Return leaves the block.
		Using response As WebResponse = request.GetResponse(), sr As StreamReader = New StreamReader(response.GetResponseStream)
			Return sr.ReadToEnd
		End Using
	End Function

	Private Sub ParseVersionFileContent()
		'Zerlegt den Inhalt der VersionFileContent
		Dim array() As String = _VersionFileContent.Split(";")
		_CurrentVersion = New Version(array(0))
		_BuildURL = array(1)
	End Sub

	Public Function DownloadBuildAsync(ziel As String) As Boolean
		Try
			' Each call creates a new WebClient; True only means the download started, with
			' progress and completion reported through the handlers below. After a
			' UriFormatException the function returns False, the Boolean default.
			_WebClient = New WebClient
			Dim uri As New Uri(_BuildURL)
			_WebClient.DownloadFileAsync(uri, ziel)
			Return True
		Catch ex As UriFormatException
			MessageBox.Show(ex.Message)
		End Try
	End Function

	Public Sub CancelDownload()
		' Before any download has started there is no client, so this does nothing.
		If _WebClient IsNot Nothing Then _WebClient.CancelAsync()
	End Sub

	Private Sub WebClient_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs) Handles _WebClient.DownloadProgressChanged
		RaiseEvent DownloadProgressChanged(Me, e)
	End Sub

	Private Sub WebClient_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles _WebClient.DownloadFileCompleted
		' Only e.Error decides the success flag, and sender is replaced by Me so listeners receive
		' the Updater.
		If e.Error Is Nothing Then
			RaiseEvent DownloadFileCompleted(Me, True)
		Else
			RaiseEvent DownloadFileCompleted(Me, False)
		End If
	End Sub

End Class
