''' <summary>
''' Checks for a newer program version through an Updater built from the given URL and hands the
''' result to the user. Check4UpdateManual searches synchronously on the caller's thread and answers
''' with message boxes, while Check4Update runs the same search on a thread-pool thread and finishes
''' in UpdateAvailableCallback. That callback marshals UI work back through ParentForm, so the
''' parent must already have a window handle. Both paths end in RunUpdate, which fills the shared
''' UpdateDialog from the Updater and closes the parent when the dialog returns Yes.
''' </summary>
Public Class UpdateCaller

	Private _UPD As Updater
	Private _UPDTask As SearchUpdateTask

	Private _ParentForm As Form
	Private _URL As String
	Private _SaveAsDialog As Boolean

	Public Event NoUpdateFound()
	Public Event UpdateFound()

	'Eigenschaften
	Public Property ParentForm As Form
		Get
			Return _ParentForm
		End Get
		Set(value As Form)
			_ParentForm = value
		End Set
	End Property
	Public Property URL As String
		Get
			Return _URL
		End Get
		Set(value As String)
			_URL = value
		End Set
	End Property
	Public Property SaveAsDialog As Boolean
		Get
			Return _SaveAsDialog
		End Get
		Set(value As Boolean)
			_SaveAsDialog = value
		End Set
	End Property

	' Konstruktor
	Public Sub New(parent As Form, url As String, Optional saveasdialog As Boolean = False)
		_URL = url
		_ParentForm = parent

		_UPD = New Updater(_URL)
		_SaveAsDialog = saveasdialog

	End Sub

	Private Delegate Function SearchUpdateTask() As Updater.SearchResult

	Public Sub Check4UpdateManual()
		' Clearing Delay keeps SearchUpdate from sleeping, since this call blocks the UI until the
		' network requests finish.
		_UPD.Delay = 0
		Dim erg As Updater.SearchResult = _UPD.SearchUpdate

		If erg = Updater.SearchResult.Yes Then
			RunUpdate()
		ElseIf erg = Updater.SearchResult.No Then
			MsgBox(UpdateDialog.Text_NoNewVersionAvailable)
		Else
			MsgBox(UpdateDialog.Text_UpdateServerNotAvailable)
		End If

	End Sub

	Public Sub Check4Update()
		' Suche im Hintergrund, das Ergebnis kommt in UpdateAvailableCallback an
		_UPDTask = New SearchUpdateTask(AddressOf _UPD.SearchUpdate)
		' The delegate is kept in _UPDTask because EndInvoke must be called on the same instance
		' that started the search.
		_UPDTask.BeginInvoke(AddressOf UpdateAvailableCallback, Nothing)
	End Sub

	Private Sub UpdateAvailableCallback(ar As IAsyncResult)
		Dim result As Updater.SearchResult = _UPDTask.EndInvoke(ar)
		' This runs on the worker thread, so both events are raised there. RunUpdate is queued
		' with BeginInvoke and not awaited, whereas Invoke blocks until CloseForm has run on the
		' UI thread.
		If result = Updater.SearchResult.Yes Then
			RaiseEvent UpdateFound()
			Dim meth As New MethodInvoker(AddressOf RunUpdate)
			_ParentForm.BeginInvoke(meth)
		Else
			MessageBox.Show("Es wurden keine neuen Updates gefunden", "Ergebnisse der Suche", MessageBoxButtons.OK, MessageBoxIcon.Information)
			Dim m As New MethodInvoker(AddressOf CloseForm)
			_ParentForm.Invoke(m)
			RaiseEvent NoUpdateFound()
		End If
	End Sub

	Public Sub CloseForm()
		frm_Update.Close()
	End Sub

	Public Sub RunUpdate()
		UpdateDialog.ProgramName = My.Application.Info.Title
		UpdateDialog.ProgramVersionText = My.Application.Info.Title & " " & _UPD.CurrentVersion.ToString
		UpdateDialog.InfoLinkURL = My.MySettings.Default.Homepage
		UpdateDialog.Updater = _UPD
		UpdateDialog.Text = My.Application.Info.Title & " Update"
		UpdateDialog.SaveAsDialog = _SaveAsDialog
		Try
			' The dialog is modal and owned by the parent; any exception while showing it is
			' swallowed.
			If UpdateDialog.ShowDialog(_ParentForm) = System.Windows.Forms.DialogResult.Yes Then
				' Parent Schließen
				_ParentForm.Close()
			End If
		Catch ex As Exception
		End Try
	End Sub

End Class
