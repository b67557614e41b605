Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Caller code can read Cancelled after the form hides itself; only the Cancel button sets it, and
''' OK never clears it.
''' </summary>
Friend Class frmDatabase
	Inherits System.Windows.Forms.Form
	
	Public Cancelled As Boolean
	
	Private Sub chkSQLServer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSQLServer.CheckStateChanged
		
		' Errors here, such as Focus failing while the form is not yet shown, are ignored so that
		' SetOptions still runs.
		On Error Resume Next
		' Switching between SQL Server and Access clears the database entry, because a server
		' database name and an Access file path are not interchangeable.
		txtDatabase.Text = ""
		txtDatabase.Focus()
		SetOptions()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Cancelled = True
		Me.Hide()
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' Settings must be saved first, because CheckDatabase reads its values back from the
		' stored settings rather than from the controls.
		SaveSettings()
		CheckDatabase()
		Me.Hide()
	End Sub
	
	Private Sub cmdPath_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPath.Click
		
		Dim lngLen As Short
		
		Dim x As System.Windows.Forms.DialogResult
		CommonDialogOpen.FileName = "*.mdb"
		CommonDialogOpen.Filter = "Access Database (*.mdb)|*.mdb"
		CommonDialogOpen.DefaultExt = "*.mdb"
		
		' Scans backwards for the last backslash and opens the dialog in that folder; for
		' "C:\Data\loans.mdb" it stops at position 8, giving "C:\Data\". With no backslash the
		' initial directory is left as it was.
		lngLen = Len(txtDatabase.Text)
		For lngLen = lngLen To 1 Step -1
			If Mid(txtDatabase.Text, lngLen, 1) = "\" Then
				CommonDialogOpen.InitialDirectory = VB.Left(txtDatabase.Text, lngLen)
				Exit For
			End If
		Next lngLen
		
		x = CommonDialogOpen.ShowDialog()
		
		If x = System.Windows.Forms.DialogResult.OK Then
			txtServer.Text = VB.Left(CommonDialogOpen.FileName, Len(CommonDialogOpen.FileName) - Len(System.IO.Path.GetFileName(CommonDialogOpen.FileName)))
			txtDatabase.Text = System.IO.Path.GetFileName(CommonDialogOpen.FileName)
		End If
		
	End Sub
	
	Private Sub frmDatabase_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		LoadSettings()
		
	End Sub

	Private Sub txtDatabase_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDatabase.Enter
		txtDatabase.SelectionStart = 0
		txtDatabase.SelectionLength = Len(txtDatabase.Text)
	End Sub
	
	Private Sub txtDatabase_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDatabase.Leave
		
		If Trim(txtDatabase.Text) = "" Then Exit Sub
		
	End Sub
	
	Private Sub SaveSettings()
		' CStr of a CheckState gives its number, so "0" means unchecked and "1" means checked;
		' LoadSettings turns it back with CShort.
		SaveSetting(My.Application.Info.ProductName, "Settings", "SQL Database", CStr(chkSQLServer.CheckState))
		SaveSetting(My.Application.Info.ProductName, "Settings", "Use Connection String", CStr(chkConnectionString.CheckState))
		SaveSetting(My.Application.Info.ProductName, "Settings", "Provider", txtServer.Text)
		SaveSetting(My.Application.Info.ProductName, "Settings", "DatabaseName", txtDatabase.Text)
		SaveSetting(My.Application.Info.ProductName, "Settings", "Connection String", txtConnectionString.Text)
	End Sub
	
	Private Sub LoadSettings()
		' The check box is set before the text boxes because changing it raises CheckStateChanged,
		' which clears txtDatabase; the reverse order would wipe the loaded name.
		chkSQLServer.CheckState = CShort(GetSetting(My.Application.Info.ProductName, "Settings", "SQL Database", 0))
		chkConnectionString.CheckState = CShort(GetSetting(My.Application.Info.ProductName, "Settings", "Use Connection String", 0))
		txtDatabase.Text = GetSetting(My.Application.Info.ProductName, "Settings", "DatabaseName", "")
		txtServer.Text = GetSetting(My.Application.Info.ProductName, "Settings", "Provider", "")
		txtConnectionString.Text = GetSetting(My.Application.Info.ProductName, "Settings", "Connection String", "")
		SetOptions()
	End Sub
	
	Private Sub SetOptions()
		' Unchecked (0) means Access mode, with a path label and the browse button; any other
		' state means SQL Server mode.
		If chkSQLServer.CheckState = CheckState.Unchecked Then
			txtServer.Visible = True
			lblProvider.Visible = True
			lblProvider.Text = "Path"
			cmdPath.Visible = True
			lblConnection.Text = "File"
		Else
			txtServer.Visible = True
			lblProvider.Visible = True
			lblProvider.Text = "Server"
			cmdPath.Visible = False
			lblConnection.Text = "DB Name"
			
		End If
	End Sub
	
	Private Sub CheckDatabase()
		
		Dim blnSQL As Boolean
		Dim blnConString As Boolean
		Dim strProvider As String
		Dim strDatabase As String
		Dim server As New LoanEngineNET.IDBServer

		' The stored "0" or "1" converts to False or True.
		blnSQL = GetSetting(My.Application.Info.ProductName, "Settings", "SQL Database", 0)
		blnConString = GetSetting(My.Application.Info.ProductName, "Settings", "Use Connection String", 0)
		strProvider = GetSetting(My.Application.Info.ProductName, "Settings", "Provider", "")
		' strDatabase first holds the connection string but is only used in the Access branch,
		' where it is replaced by the file name.
		strDatabase = GetSetting(My.Application.Info.ProductName, "Settings", "Connection String", "")
		If Not blnSQL And Not blnConString Then
			strDatabase = GetSetting(My.Application.Info.ProductName, "Settings", "DatabaseName", "")
			' Dir returns an empty string when no file matches the joined path, which is what
			' triggers the offer to create it.
			If Dir(strProvider & strDatabase) = "" Then
				If MsgBox("MDB Does not exist do you wish to Create it?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.ProductName) = MsgBoxResult.Yes Then
					server.CreateMDB(strProvider, strDatabase, True)
				End If
			End If
		End If

	End Sub
	
End Class
