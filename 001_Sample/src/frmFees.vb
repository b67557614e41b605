Option Strict Off
Option Explicit On
Imports LoanEngineNET
''' <summary>
''' Lets a user keep the fees held in a Loan's Fees collection, using a list view and an entry panel
''' below it. The caller sets Loan before showing the form. Load builds the columns, the paid-when
''' choices and the fee-default names, and the first Activated event runs LoadData to add one row
''' per fee; each row's Name holds that fee's ItemKey. The add and edit buttons enable the panel,
''' and the confirm tick writes it into a new or amended Fee through AddFee or EditFee. Closing from
''' the frame hides the form rather than disposing it, so the caller can read Cancelled and IsDirty
''' afterwards.
''' </summary>
Friend Class frmFees
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set True when the user closes the window from its frame; nothing here sets it back, and the
	''' close button leaves it unchanged.
	''' </summary>
	Private mblnCancelled As Boolean
	''' <summary>
	''' Set by the add, edit, delete and confirm buttons as soon as they are pressed, even when no
	''' fee ends up changed.
	''' </summary>
	Private mblnIsDirty As Boolean
	''' <summary>
	''' True from Load until the first Activated event, so LoadData runs once, after the form is
	''' shown, rather than on every activation.
	''' </summary>
	Private mblnFormLoad As Boolean
    ''' <summary>
    ''' Chooses what the confirm tick does: True amends the selected fee, False adds a new one.
    ''' </summary>
    Private mblnEditing As Boolean
    Private mblnLoading As Boolean
    Private m_DecimalPlaces As Object
    Private m_DecimalSymbol As Object
	Private m_NumPeriods As Long
    Private mobjLoan As Loan = Nothing
	
    ''' <summary>
    ''' cboItem lists these names in the collection's enumeration order, and LoadFeeDefault looks
    ''' one up by the combo's zero-based selected index.
    ''' </summary>
    Private m_FeeDefaults As New FeeDefaults
    Public Fees As New Fees
    Public FeeDefaults As New FeeDefaults
	Public LoanID As Integer
	
	
	
    Public ReadOnly Property Editing() As Boolean
        Get
            Editing = mblnEditing
        End Get
    End Property
	
    Public Property Loan() As Loan
        Get
            Loan = mobjLoan
        End Get
        Set(ByVal Value As Loan)
            mobjLoan = Value
        End Set
    End Property
	
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = mblnCancelled
        End Get
    End Property
	
    Public ReadOnly Property IsDirty() As Boolean
        Get
            IsDirty = mblnIsDirty
        End Get
    End Property
	
	
    ''' <summary>
    ''' LoadData is called here with no argument, so it does nothing unless Loan was set before the
    ''' form was shown.
    ''' </summary>
    Private Sub frmFees_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		If mblnFormLoad Then
			mblnFormLoad = False
            Me.LoadData()
		End If
	End Sub
	
    Private Sub frmFees_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		mblnFormLoad = True
		Initialise()
	End Sub
	
	''' <summary>
	''' Leaves the list and combos built and the entry panel cleared and disabled; no loan data is
	''' read, so this works before Loan is set.
	''' </summary>
	Private Sub Initialise()
		SetListView()
		LoadCombo()
		LoadFeeDefaults()
		SetOptions()
		ClearEntry()
        Me.SetEdit(False)
	End Sub
	
    ''' <summary>
    ''' A close from the frame is cancelled and the form only hidden, so the caller keeps the
    ''' instance and its state; other close reasons go ahead.
    ''' </summary>
    Private Sub frmFees_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		On Error Resume Next
		If UnloadMode = System.Windows.Forms.CloseReason.UserClosing Then
			Cancel = True
			mblnCancelled = True
			Me.Hide()
		End If
		eventArgs.Cancel = Cancel
	End Sub
	
	
	''' <summary>
	''' Index 3 gives 0 and index 4 gives 1, so only the Period and Custom choices show the period
	''' field; Custom also shows the spread and relabels the period as its start. Example: index 1
	''' gives -2, and both fields are hidden.
	''' </summary>
	Private Sub SetPaidWhen()
		Select Case cboPaidWhen.SelectedIndex - 3
			Case 0, 1
				txtPeriods.Visible = True
				lblPeriods.Visible = True
				lblPeriods.Text = "Periods:"
				' A period of zero or blank becomes 1 whenever the field is shown.
				If txtPeriods.Text = "" Or txtPeriods.Text = "0" Then txtPeriods.Text = "1"
				
				If cboPaidWhen.SelectedIndex = 4 Then
					lblSpread.Visible = True
                    lblPeriods.Text = "Start Period:"
					txtSpread.Visible = True
					If txtSpread.Text = "" Or txtSpread.Text = "0" Then txtSpread.Text = "1"
				Else
					lblSpread.Visible = False
					txtSpread.Visible = False
				End If
			Case Else
				txtPeriods.Visible = False
				lblPeriods.Visible = False
				lblSpread.Visible = False
				txtSpread.Visible = False
				lblPeriods.Text = "Periods:"
		End Select
	End Sub
	
    Private Sub cboItem_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboItem.TextChanged
		SetCommandButtons()
	End Sub
	
    ''' <summary>
    ''' Picking a stored default copies its charge and paid-when rule into the panel.
    ''' </summary>
    Private Sub cboItem_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboItem.SelectedIndexChanged
		LoadFeeDefault()
		SetCommandButtons()
	End Sub
	
    Private Sub cboItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboItem.Leave
		If Not mblnEditing Then LoadFeeDefault()
		SetCommandButtons()
	End Sub
	
    Private Sub cboPaidWhen_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboPaidWhen.SelectedIndexChanged
		SetPaidWhen()
	End Sub
	
    ''' <summary>
    ''' Keeps field visibility in step when the choice changes from the keyboard; the key values are
    ''' not used.
    ''' </summary>
    Private Sub cboPaidWhen_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cboPaidWhen.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		SetPaidWhen()
	End Sub
	
    ''' <summary>
    ''' The panel is enabled before it is cleared, and the flag is reset so the confirm tick adds a
    ''' fee rather than amending one.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		mblnEditing = False
        Me.SetEdit(True)
		ClearEntry()
		mblnIsDirty = True
	End Sub
	
    ''' <summary>
    ''' Hides the form without setting mblnCancelled, unlike a close from the frame.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Hide()
	End Sub
	
    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
		If lsvItems.FocusedItem Is Nothing Then Exit Sub
		
		mblnEditing = True
		PopulateEdit()
        Me.SetEdit(True)
		mblnIsDirty = True
	End Sub
	
    Private Sub cmdMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMinus.Click
		If lsvItems.FocusedItem Is Nothing Then Exit Sub
		
		' A No answer leaves both the list and the loan untouched.
		If MsgBox("Do you wish to Delete Selected Fee", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
		
		mblnEditing = False
		RemoveFee()
		mblnIsDirty = True
	End Sub
	
    ''' <summary>
    ''' Index 0 rebuilds the list from the loan, index 1 saves the panel, and index 2 only disables
    ''' the panel without reloading.
    ''' </summary>
    Private Sub cmdTick_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTick.Click
        Dim Index As Short = cmdTick.GetIndex(eventSender)
		Select Case Index
			Case 0 'Cancel
                Me.LoadData()
			Case 1 ' Add
				' Nothing happens when there is neither a paid-when choice nor a fee; a zero fee
				' with a choice saves nothing and leaves the panel enabled, but still sets the
				' dirty flag.
				If cboPaidWhen.SelectedIndex = -1 And ParseCharge(txtFee.Text) = 0 Then Exit Sub
				
				If ParseCharge(txtFee.Text) <> 0 Then
					If Not Editing Then
						AddFee()
					Else
						EditFee()
					End If
                    SetEdit(False)
				End If
				mblnIsDirty = True
			Case 2
				CancelEdit()
		End Select
	End Sub
	
	''' <summary>
	''' Shows the focused fee in the panel without enabling it for editing.
	''' </summary>
	Private Sub LoadSelectedFee()
        On Error Resume Next
		
		If lsvItems.FocusedItem Is Nothing Then Exit Sub
		PopulateEdit()
	End Sub
	
    Private Sub lsvItems_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsvItems.Click
		LoadSelectedFee()
	End Sub
	
    Private Sub lsvItems_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsvItems.DoubleClick
        cmdEdit_Click(cmdEdit, New System.EventArgs())
	End Sub
	
    Private Sub lsvItems_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lsvItems.KeyPress
        ' A NUL character is marked handled; every other key passes through unchanged.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	
    Private Sub lsvItems_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lsvItems.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		' 38 and 40 are the Up and Down arrow key codes, so stepping through the list refreshes
		' the panel as a click does.
		If KeyCode = 40 Or KeyCode = 38 Then
			LoadSelectedFee()
		End If
	End Sub
	
    ''' <summary>
    ''' With no custom sorter, the ListView sorts on item text, so every column click toggles the
    ''' order of the Name column, whichever column was clicked.
    ''' </summary>
    Private Sub lsvItems_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lsvItems.ColumnClick
        Dim ColumnHeader As System.Windows.Forms.ColumnHeader = lsvItems.Columns.Item(eventArgs.Column)
        If lsvItems.Sorting = System.Windows.Forms.SortOrder.Ascending Then
            lsvItems.Sorting = System.Windows.Forms.SortOrder.Descending
        Else
            lsvItems.Sorting = System.Windows.Forms.SortOrder.Ascending
        End If
        lsvItems.Sort()
    End Sub
	
    ''' <summary>
    ''' The order must match the PaidWhen values: AddFee and EditFee store SelectedIndex as
    ''' PaidWhen, PopulateEdit sets it back the same way, and SetPaidWhen tests indexes 3 and 4.
    ''' </summary>
    Private Sub LoadCombo()
        cboPaidWhen.Items.Clear()
        cboPaidWhen.Items.Add("First Installment")
        cboPaidWhen.Items.Add("Spread in Installments")
        cboPaidWhen.Items.Add("Last Installment")
        cboPaidWhen.Items.Add("Period Installment")
        cboPaidWhen.Items.Add("Custom Installment")
    End Sub
	
    ''' <summary>
    ''' A loan passed in replaces the stored one; without either, it exits before touching the list.
    ''' The list is hidden while it is rebuilt from scratch.
    ''' </summary>
    Overloads Sub LoadData(Optional ByRef Loan As Loan = Nothing)
        On Error GoTo errLoadData
	
        Dim objFee As Fee

        If Not Loan Is Nothing Then mobjLoan = Loan
        If mobjLoan Is Nothing Then Exit Sub
        If mblnLoading Then Exit Sub
        mblnLoading = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        SetListView()
        lsvItems.Visible = False
        LoadFeeDefaults()
        SetBoundaries()

        ' DoEvents keeps the window responsive while rows are added.
        For Each objFee In mobjLoan.Fees
            System.Windows.Forms.Application.DoEvents()
            PopulateLine(objFee)
        Next
        ' Setting the sort order sorts the rows already added.
        lsvItems.Sorting = System.Windows.Forms.SortOrder.Descending

        LoadSelectedFee()
        mobjLoan.Fees.Refresh()
        SetOptions()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        lsvItems.Visible = True
        mblnLoading = False
        Exit Sub

' Any error only restores the list's visibility and the cursor; rows already added stay.
errLoadData:
        mblnLoading = False
        lsvItems.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
    End Sub
	
    ''' <summary>
    ''' A new item has only its text as subitem 0, so the charge and paid-when text are inserted at
    ''' 1 and 2. A fee without a key is given a GUID here, and later lookups by row Name rely on it.
    ''' </summary>
    Private Sub PopulateLine(ByRef objFee As Fee, Optional ByRef strKey As String = "")
        On Error GoTo PopulateLineOnError
        Dim itmX As System.Windows.Forms.ListViewItem

        itmX = lsvItems.Items.Add(objFee.Name)
        itmX.Text = objFee.Name
        If strKey = "" Then
            If objFee.ItemKey = "" Then objFee.ItemKey = GetGUID()
            itmX.Name = objFee.ItemKey
        Else
            itmX.Name = strKey
        End If

        ' A new ListViewItem holds one subitem, so this normally takes the Insert branch.
        If itmX.SubItems.Count > 1 Then
            itmX.SubItems(1).Text = mobjLoan.FormatCurrencyOutput(objFee.Charge, False)
        Else
            itmX.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, mobjLoan.FormatCurrencyOutput(objFee.Charge, False)))
        End If

        If itmX.SubItems.Count > 2 Then
            itmX.SubItems(2).Text = GetPaidWhenTranslation(objFee.PaidWhen)
        Else
            itmX.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, GetPaidWhenTranslation(objFee.PaidWhen)))
        End If
		
PopulateLineOnError:
        On Error Resume Next
    End Sub
	
    ''' <summary>
    ''' Same as PopulateLine but rewrites an existing row; with no row given, it uses the focused
    ''' one, and any error leaves the row partly updated.
    ''' </summary>
    Private Sub UpdateLine(ByRef objFee As Fee, Optional ByRef itmX As System.Windows.Forms.ListViewItem = Nothing)
        On Error GoTo UpdateLineOnError
		
        If itmX Is Nothing Then itmX = lsvItems.FocusedItem
        itmX.Text = objFee.Name
		
        If itmX.SubItems.Count > 1 Then
            itmX.SubItems(1).Text = mobjLoan.FormatCurrencyOutput(objFee.Charge, False)
        Else
            itmX.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, mobjLoan.FormatCurrencyOutput(objFee.Charge, False)))
        End If
		
        If itmX.SubItems.Count > 2 Then
            itmX.SubItems(2).Text = GetPaidWhenTranslation(objFee.PaidWhen)
        Else
            itmX.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, GetPaidWhenTranslation(objFee.PaidWhen)))
        End If
		
UpdateLineOnError:
        On Error Resume Next
    End Sub
	
    ''' <summary>
    ''' Edit and delete are enabled only while the list has rows.
    ''' </summary>
    Private Sub SetCommandButtons()
        On Error Resume Next
        With Me
            .cmdEdit.Enabled = IIf(lsvItems.Items.Count > 0, True, False)
            .cmdMinus.Enabled = IIf(lsvItems.Items.Count > 0, True, False)
        End With
    End Sub
	
    ''' <summary>
    ''' Takes the balloon period for balloon loans, otherwise the full period count, and raises it
    ''' to at least 1. The upper clamp runs after this, so with Periods 0 the value goes to 1 and
    ''' then back to 0.
    ''' </summary>
    Private Sub SetBoundaries()
        On Error GoTo SetBoundariesOnError
        If mobjLoan Is Nothing Then Exit Sub
        If mobjLoan.Balloon Then
            m_NumPeriods = mobjLoan.BalloonPeriod
        Else
            m_NumPeriods = mobjLoan.Periods
        End If
        If m_NumPeriods < 1 Then m_NumPeriods = 1
		
        If mobjLoan.Balloon Then
            If m_NumPeriods > mobjLoan.BalloonPeriod Then m_NumPeriods = mobjLoan.BalloonPeriod
        Else
            If m_NumPeriods > mobjLoan.Periods Then m_NumPeriods = mobjLoan.Periods
        End If
SetBoundariesOnError:
        On Error Resume Next
    End Sub
	
    ''' <summary>
    ''' Reloads the defaults on each call, so the name list follows the stored defaults; any load
    ''' error leaves the combo as it was.
    ''' </summary>
    Private Sub LoadFeeDefaults()
        On Error GoTo LoadFeeDefaultsOnError
        Dim intID As Integer
        Dim objFeeDefault As FeeDefault

        m_FeeDefaults = New FeeDefaults
        m_FeeDefaults.Load("", 0)
        cboItem.Items.Clear()
        intID = 1
        For Each objFeeDefault In m_FeeDefaults
            ' The item data counts from 1 in list order; LoadFeeDefault uses the selected index,
            ' not this value.
            cboItem.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(objFeeDefault.Name, intID))
            intID = intID + 1
        Next
        Exit Sub
LoadFeeDefaultsOnError:
    End Sub
	
    ''' <summary>
    ''' Typed text that matches no entry gives index -1; any error from the lookup ends the method
    ''' with the fields unchanged.
    ''' </summary>
    Private Sub LoadFeeDefault()
        On Error GoTo LoadFeeDefaultOnError
        Dim objFeeDefault As FeeDefault

        objFeeDefault = m_FeeDefaults(cboItem.SelectedIndex)
        txtFee.Text = objFeeDefault.Charge
        ' Setting the index fires SetPaidWhen, which shows or hides the period and spread fields
        ' for this rule.
        cboPaidWhen.SelectedIndex = objFeeDefault.PaidWhen
        If txtPeriods.Text = "" Or txtPeriods.Text = "0" Then txtPeriods.Text = "1"
        If txtSpread.Text = "" Or txtSpread.Text = "0" Then txtSpread.Text = "1"
        Exit Sub

LoadFeeDefaultOnError:
    End Sub
	
    ''' <summary>
    ''' Paid-when index 0 hides the period and spread fields, and SetOptions applies that straight
    ''' away.
    ''' </summary>
    Private Sub ClearEntry()
        On Error Resume Next
        cboItem.Text = ""
        cboPaidWhen.SelectedIndex = 0
        txtFee.Text = 0
        txtPeriods.Text = 0
        txtSpread.Text = 0
        SetOptions()
    End Sub
	
    ''' <summary>
    ''' With no paid-when choice it falls back to FirstInstallment. The charge is read in the current
    ''' culture, falling back to Val, and Val reads the leading number of the other fields, so an
    ''' empty or non-numeric field gives 0.
    ''' </summary>
    Public Sub AddFee()
        On Error GoTo AddFeeOnError
        Dim objFee As New Fee

        With objFee
            If cboPaidWhen.SelectedIndex = -1 Then
                .PaidWhen = Loan.PaidWhenEnum.First_Installment
            Else
                .PaidWhen = cboPaidWhen.SelectedIndex
            End If

            .Name = Trim(cboItem.Text)
            .Charge = ParseCharge(txtFee.Text)
            .Period = Val(txtPeriods.Text)
            .Spread = Val(txtSpread.Text)
            .ItemKey = GetGUID()
        End With

        mobjLoan.Fees.Add(objFee, objFee.ItemKey)
        ' Rebuilds the whole list from the loan rather than adding one row, so the new fee appears
        ' in its sorted place.
        LoadData()
        Exit Sub
AddFeeOnError:
    End Sub
	
    ''' <summary>
    ''' Every selected row is removed, not only the focused one, both from the loan's Fees and from
    ''' the list; any error is skipped.
    ''' </summary>
    Public Sub RemoveFee()
        On Error Resume Next

        Dim oItem As System.Windows.Forms.ListViewItem

        If lsvItems.FocusedItem Is Nothing Then Exit Sub

        For Each oItem In lsvItems.Items
            ' Rows with no Name are removed from Fees by their list position, and others by their
            ' key.
            If oItem.Selected = True Then
                If oItem.Name = "" Then
                    'Childitem
                    mobjLoan.Fees.Remove(oItem.Index)
                Else
                    With oItem
                        mobjLoan.Fees.Remove(.Name)
                    End With
                End If
                lsvItems.Items.RemoveAt(oItem.Index)
            End If
        Next

        lsvItems.Refresh()
    End Sub
	
    ''' <summary>
    ''' Changes the focused row, the one shown in the panel; the focused-item check guards against
    ''' a list with nothing focused.
    ''' </summary>
    Public Sub EditFee()
        On Error GoTo AddFeeOnError


        If lsvItems.FocusedItem Is Nothing Then Exit Sub

        Dim oitem As System.Windows.Forms.ListViewItem
        Dim objFee As New Fee
        oitem = lsvItems.FocusedItem

        With objFee
            If cboPaidWhen.SelectedIndex = -1 Then
                .PaidWhen = Loan.PaidWhenEnum.First_Installment
            Else
                .PaidWhen = cboPaidWhen.SelectedIndex
            End If
            .Name = Trim(cboItem.Text)
            .Charge = ParseCharge(txtFee.Text)
            .Period = Val(txtPeriods.Text)
            .Spread = Val(txtSpread.Text)
            ' Reusing the row's key lets Amend replace the fee stored under it, and the row is
            ' updated in place without a reload.
            .ItemKey = oitem.Name
        End With

        mobjLoan.Fees.Amend(objFee, oitem.Name)
        UpdateLine(objFee, oitem)
        SetOptions()

        Exit Sub
AddFeeOnError:

    End Sub
	
    Private Function ParseCharge(ByVal strText As String) As Double
        Dim dblValue As Double
        If Double.TryParse(strText, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, dblValue) Then Return dblValue
        Return Val(strText)
    End Function

    ''' <summary>
    ''' Applies paid-when visibility first, then the button states.
    ''' </summary>
    Private Sub SetOptions()
        SetPaidWhen()
        SetCommandButtons()
    End Sub
	
    ''' <summary>
    ''' Looks up the fee by row key, or by list position for rows with no key.
    ''' </summary>
    Private Sub PopulateEdit()
        On Error GoTo PopulateEditError

        If lsvItems.FocusedItem Is Nothing Then Exit Sub

        Dim objFee As New Fee
        If lsvItems.FocusedItem.Name = "" Then
            objFee = mobjLoan.Fees(lsvItems.FocusedItem.Index)
        Else
            objFee = mobjLoan.Fees(lsvItems.FocusedItem.Name)
        End If

        With objFee
            ' The name is set first because a matching name can select a default and fire
            ' LoadFeeDefault; the lines after it then replace those values with the fee's own.
            cboItem.Text = .Name
            cboPaidWhen.SelectedIndex = .PaidWhen
            txtFee.Text = .Charge
            txtPeriods.Text = .Period
            txtSpread.Text = .Spread
        End With
        Exit Sub
PopulateEditError:
    End Sub
	
    Public Sub CancelEdit()
        Me.SetEdit(False)
    End Sub
	
    ''' <summary>
    ''' Only the confirm and cancel ticks follow the panel; the reload tick and the list buttons
    ''' stay enabled.
    ''' </summary>
    Public Sub SetEdit(Optional ByRef Editing As Boolean = True)
        If Editing Then
            cboItem.Enabled = True
            cboPaidWhen.Enabled = True
            txtFee.Enabled = True
            txtPeriods.Enabled = True
            txtSpread.Enabled = True
            cmdTick.Item(1).Enabled = True
            cmdTick.Item(2).Enabled = True
        Else
            cboItem.Enabled = False
            cboPaidWhen.Enabled = False
            txtFee.Enabled = False
            txtPeriods.Enabled = False
            txtSpread.Enabled = False
            cmdTick.Item(1).Enabled = False
            cmdTick.Item(2).Enabled = False
        End If
    End Sub
	
    ''' <summary>
    ''' PopulateLine and UpdateLine fill subitems 1 and 2 to match these columns.
    ''' </summary>
    Private Sub SetListView()
        lsvItems.Columns.Clear()
        lsvItems.Items.Clear()
        lsvItems.View = Windows.Forms.View.Details
        lsvItems.Columns.Add("Name", 150)
        lsvItems.Columns.Add("Premium", 100)
        lsvItems.Columns.Add("Paid When", 150)
    End Sub
	
    ''' <summary>
    ''' Refreshes the button states on every key; a NUL character is marked handled.
    ''' </summary>
    Private Sub txtPeriods_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPeriods.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        SetCommandButtons()
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then e.Handled = True
    End Sub
End Class
