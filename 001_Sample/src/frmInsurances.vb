Partial Friend Class frmInsurances
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only when the user closes the window from its frame; nothing in this class sets
    ''' it back to False, so a reused instance keeps reporting a cancel.
    ''' </summary>
    Private mblnCancelled As Boolean
	Private mblnIsDirty As Boolean
	''' <summary>
	''' Raised in Load and cleared on the first Activated event, so LoadData runs once per load,
	''' after the form is on screen, rather than on every activation.
	''' </summary>
	Private mblnFormLoad As Boolean
	Private mblnLoading As Boolean
    ''' <summary>
    ''' Tells the save button whether to amend the focused row (True) or add a new insurance
    ''' (False); set by the edit, add and delete buttons.
    ''' </summary>
    Private mblnEditing As Boolean
    Private m_DecimalPlaces, m_DecimalSymbol As Object
    Private m_NumPeriods As Long
	Private mobjLoan As LoanEngineNET.Loan = Nothing
	Private m_InsuranceDefaults As New LoanEngineNET.InsuranceDefaults
    Public Insurances As New LoanEngineNET.Insurances
    Public InsuranceDefaults As New LoanEngineNET.InsuranceDefaults
    Public LoanID As Integer

#Region "Properties"

    Public ReadOnly Property Editing() As Boolean
        Get
            Editing = mblnEditing
        End Get
    End Property

	Public Property Loan() As LoanEngineNET.Loan
        Get
            Loan = mobjLoan
        End Get
        Set(ByVal Value As LoanEngineNET.Loan)
            mobjLoan = Value
        End Set
    End Property

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = mblnCancelled
        End Get
    End Property

    ''' <summary>
    ''' Becomes True after add, edit, delete or save is pressed, even when nothing is changed or
    ''' saved; this class never clears it.
    ''' </summary>
    Public ReadOnly Property IsDirty() As Boolean
        Get
            IsDirty = mblnIsDirty
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Loan must already be assigned when the form first activates, because LoadData exits quietly
    ''' if no loan is held.
    ''' </summary>
    Private Sub frmInsurances_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
        If mblnFormLoad Then
            mblnFormLoad = False
            LoadData()
        End If
    End Sub

    Private Sub frmInsurances_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        mblnFormLoad = True
        Initialise()
    End Sub

    ''' <summary>
    ''' The order matters: columns and the Paid When choices must exist before ClearEntry selects
    ''' index 0, and SetEdit(False) leaves the entry fields read-only until add or edit is pressed.
    ''' </summary>
    Private Sub Initialise()
        SetListView()
		LoadCombo()
		LoadInsuranceDefaults()
        SetOptions()
		ClearEntry()
		SetEdit((False))
	End Sub

    Private Sub frmInsurances_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        On Error Resume Next

        ' A user close is turned into a hide and flagged as cancelled, so the form instance
        ' survives for the caller to read; closes for other reasons go ahead.
        If UnloadMode = System.Windows.Forms.CloseReason.UserClosing Then
            Cancel = True
            mblnCancelled = True
            Me.Hide()
        End If
        eventArgs.Cancel = Cancel
    End Sub


    ''' <summary>
    ''' Shows only the inputs the chosen Paid When needs: index 3 shows Periods, index 4 also shows
    ''' Spread Over and relabels Periods as Start Period, and every other index hides both. A blank
    ''' or zero value in a shown field becomes 1, so choosing Custom Installment on a cleared entry
    ''' shows Start Period 1 and Spread Over 1.
    ''' </summary>
    Private Sub SetPaidWhen()

        Select Case cboPaidWhen.SelectedIndex
            Case 3 To 4

                txtPeriods.Visible = True
                lblPeriods.Visible = True
                lblPeriods.Text = "Periods:"
                If txtPeriods.Text = vbNullString Or txtPeriods.Text = "0" Then txtPeriods.Text = "1"

                If cboPaidWhen.SelectedIndex = 4 Then
                    lblSpread.Visible = True
                    lblPeriods.Text = "Start Period:"
                    txtSpread.Visible = True
                    If txtSpread.Text = vbNullString Or txtSpread.Text = "0" Then txtSpread.Text = "1"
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
    ''' Picking a stored default copies its premium and Paid When into the entry fields; leaving the
    ''' box does the same when adding, covering a name typed to match a list entry.
    ''' </summary>
    Private Sub cboItem_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboItem.SelectedIndexChanged
        LoadInsuranceDefault()
        SetCommandButtons()
    End Sub

    Private Sub cboItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboItem.Leave
        If Not mblnEditing Then LoadInsuranceDefault()
        SetCommandButtons()
    End Sub

    Private Sub cboPaidWhen_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboPaidWhen.SelectedIndexChanged
		SetPaidWhen()
	End Sub

    Private Sub cboPaidWhen_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cboPaidWhen.KeyUp
        Dim KeyCode, Shift As Short
        Dim KeyData As Integer = eventArgs.KeyData
        KeyCode = eventArgs.KeyCode
        Shift = KeyData \ &H10000
		SetPaidWhen()
	End Sub

    ''' <summary>
    ''' Clears the entry fields and opens them for a new item; the save button then adds rather than
    ''' amends because mblnEditing is False.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		mblnEditing = False
		SetEdit((True))
		ClearEntry()
		mblnIsDirty = True
	End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Nothing happens without a focused row; otherwise that row's values are loaded into the
    ''' fields and the save button will amend it.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
        If lsvItems.FocusedItem Is Nothing Then Exit Sub
        mblnEditing = True
        PopulateEdit()
        SetEdit((True))
        mblnIsDirty = True
    End Sub

    Private Sub cmdMinus_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMinus.Click
        If lsvItems.FocusedItem Is Nothing Then Exit Sub
        If MsgBox("Do you wish to Delete Selected Insurance", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        mblnEditing = False
        RemoveInsurance()
        mblnIsDirty = True
    End Sub
    ''' <summary>
    ''' The three tick buttons share this handler: index 0 reloads the list from the loan, 1 saves
    ''' the entry, and 2 leaves edit mode without saving.
    ''' </summary>
    Private Sub cmdTick_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTick.Click
        Dim Item As Short = cmdTick.GetIndex(eventSender)
        Select Case Item
            Case 0
                LoadData()
            Case 1
                ' With no Paid When chosen and a zero premium nothing happens; with a zero premium
                ' but a choice made, nothing is saved and edit mode stays on, yet the form is
                ' still marked dirty.
                If cboPaidWhen.SelectedIndex = -1 And ParsePremium(txtInsurance.Text) = 0 Then Exit Sub
                If ParsePremium(txtInsurance.Text) <> 0 Then
                    If Not Editing Then
                        AddInsurance()
                    Else
                        EditInsurance()
                    End If
                    SetEdit((False))
                End If
                mblnIsDirty = True
            Case 2
                CancelEdit()
        End Select

    End Sub

    ''' <summary>
    ''' Shows the focused row's values in the fields without enabling them, so browsing the list
    ''' never changes the loan.
    ''' </summary>
    Private Sub LoadSelectedInsurance()
        On Error Resume Next
        If lsvItems.FocusedItem Is Nothing Then Exit Sub
        PopulateEdit()
    End Sub

    Private Sub lsvItems_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsvItems.Click
		LoadSelectedInsurance()
    End Sub

    Private Sub lsvItems_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsvItems.DoubleClick
		cmdEdit_Click(cmdEdit, New System.EventArgs())
	End Sub

    Private Sub lsvItems_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles lsvItems.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True

	End Sub

    ''' <summary>
    ''' Only key codes 40 and 38 reload the fields, so moving through the list by those keys keeps
    ''' the fields in step with the focused row.
    ''' </summary>
    Private Sub lsvItems_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lsvItems.KeyUp
        Dim KeyCode, Shift As Short
        Dim KeyData As Integer = eventArgs.KeyData
        KeyCode = eventArgs.KeyCode
        Shift = KeyData \ &H10000

        If KeyCode = 40 Or KeyCode = 38 Then
            LoadSelectedInsurance()
		End If
	End Sub

    ''' <summary>
    ''' The clicked column is read but not used for sorting: with no custom sorter, setting Sorting
    ''' orders rows by item text, which is the Name column. Each click flips between ascending and
    ''' descending.
    ''' </summary>
    Private Sub lsvItems_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lsvItems.ColumnClick
        Dim objColumnHeader As System.Windows.Forms.ColumnHeader
        objColumnHeader = lsvItems.Columns(eventArgs.Column)
        If lsvItems.Sorting = System.Windows.Forms.SortOrder.Ascending Then
            lsvItems.Sorting = System.Windows.Forms.SortOrder.Descending
        Else
            lsvItems.Sorting = System.Windows.Forms.SortOrder.Ascending
        End If
        lsvItems.Sort()
    End Sub

    ''' <summary>
    ''' Each item's position is the value stored as PaidWhen, because add and edit save
    ''' SelectedIndex directly and PopulateEdit selects by it; reordering these items changes the
    ''' meaning of saved values.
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
    ''' Rebuilds the list from the loan's Insurances. A loan passed in replaces the held one; with
    ''' neither, nothing happens. The list is hidden while rows are added, and on any error it is
    ''' shown again and the cursor restored.
    ''' </summary>
    Public Sub LoadData(Optional ByRef Loan As LoanEngineNET.Loan = Nothing)
		Dim objInsurance As LoanEngineNET.Insurance

        On Error GoTo err_Renamed

        If Not Loan Is Nothing Then mobjLoan = Loan
		If mobjLoan Is Nothing Then
            Exit Sub
        End If
        If mblnLoading Then Exit Sub
        mblnLoading = True

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		SetListView()
        lsvItems.Visible = False

            LoadInsuranceDefaults()
            SetBoundaries()

            For Each objInsurance In mobjLoan.Insurances
                ' Lets the form keep processing window messages while a long list of rows is
                ' built.
                System.Windows.Forms.Application.DoEvents()
                PopulateLine(objInsurance)
            Next objInsurance
            lsvItems.Sorting = System.Windows.Forms.SortOrder.Descending
            LoadSelectedInsurance()

            mobjLoan.Insurances.Refresh()
            SetOptions()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            lsvItems.Visible = True
            mblnLoading = False
            Exit Sub
err_Renamed:
        mblnLoading = False
        lsvItems.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' A blank ItemKey gets a new GUID, which is stored on the insurance and used as the row's
    ''' Name, so later Remove, Amend and Item calls can find the insurance by key. A row with an
    ''' empty Name is matched by its position instead.
    ''' </summary>
    Private Sub PopulateLine(ByRef objInsurance As LoanEngineNET.Insurance, Optional ByRef strKey As String = "")
        On Error GoTo err_Renamed
        Dim itmX As System.Windows.Forms.ListViewItem
        itmX = lsvItems.Items.Add(objInsurance.Name)
        itmX.Text = objInsurance.Name
        If strKey = vbNullString Then
            If objInsurance.ItemKey = vbNullString Then objInsurance.ItemKey = GetGUID()
            itmX.Name = objInsurance.ItemKey
        Else
            itmX.Name = strKey
        End If

        ' The row is new, so the Premium and Paid When subitems are inserted at positions 1 and 2;
        ' the update branch is taken only when they already exist.
        If itmX.SubItems.Count > 1 Then
            itmX.SubItems.Item(1).Text = mobjLoan.FormatCurrencyOutput(objInsurance.Premium, False)
        Else
            itmX.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, mobjLoan.FormatCurrencyOutput(objInsurance.Premium, False)))
        End If

        If itmX.SubItems.Count > 2 Then
            itmX.SubItems(2).Text = GetPaidWhenTranslation(objInsurance.PaidWhen)
        Else
            itmX.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, GetPaidWhenTranslation(objInsurance.PaidWhen)))
        End If
err_Renamed:
        On Error Resume Next
    End Sub

	''' <summary>
	''' Rewrites one row in place after an amend, so the whole list does not have to be reloaded;
	''' with no row passed, the focused row is used.
	''' </summary>
	Private Sub UpdateLine(ByRef objInsurance As LoanEngineNET.Insurance, Optional ByRef itmX As System.Windows.Forms.ListViewItem = Nothing)
		On Error GoTo err_Renamed

        If itmX Is Nothing Then
            itmX = Me.lsvItems.FocusedItem
        End If

		itmX.Text = objInsurance.Name
        If itmX.SubItems.Count > 1 Then
            itmX.SubItems.Item(1).Text = mobjLoan.FormatCurrencyOutput(objInsurance.Premium, False)
        Else
            itmX.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, mobjLoan.FormatCurrencyOutput(objInsurance.Premium, False)))
		End If

        If itmX.SubItems.Count > 2 Then
            itmX.SubItems(2).Text = GetPaidWhenTranslation(objInsurance.PaidWhen)
        Else
            itmX.SubItems.Insert(2, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, GetPaidWhenTranslation(objInsurance.PaidWhen)))
        End If

err_Renamed:
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Edit and delete are enabled only while the list has at least one row.
    ''' </summary>
    Private Sub SetCommandButtons()
        On Error Resume Next
        With Me
            .cmdEdit.Enabled = IIf(lsvItems.Items.Count > 0, True, False)
            .cmdMinus.Enabled = IIf(lsvItems.Items.Count > 0, True, False)
        End With
    End Sub

    ''' <summary>
    ''' Takes the period count from the balloon period for balloon loans and from Periods otherwise,
    ''' raising values below 1 to 1; for example, a non-balloon loan with 36 periods gives 36.
    ''' </summary>
    Private Sub SetBoundaries()
        On Error GoTo err_Renamed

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
err_Renamed:
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Reloads the stored defaults into the name box each time, replacing any earlier entries; each
    ''' entry carries a counter starting at 1, and any load error leaves the box as far as it got.
    ''' </summary>
    Private Sub LoadInsuranceDefaults()
		Dim i As Integer
		Dim objInsuranceDefault As LoanEngineNET.InsuranceDefault

        On Error GoTo err_Renamed
        m_InsuranceDefaults = New LoanEngineNET.InsuranceDefaults
		m_InsuranceDefaults.Load("", 0)

		Me.cboItem.Items.Clear()

        i = 1
        For Each objInsuranceDefault In m_InsuranceDefaults
            cboItem.Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(objInsuranceDefault.Name, i))
            i = i + 1
        Next objInsuranceDefault

        Exit Sub
err_Renamed:
    End Sub

    Private Sub LoadInsuranceDefault()
		Dim objInsuranceDefault As LoanEngineNET.InsuranceDefault

        On Error GoTo err_Renamed

        ' The combo position picks the default, so the box must list defaults in the same order as
        ' m_InsuranceDefaults; any error here is swallowed and the fields stay as they were.
        objInsuranceDefault = m_InsuranceDefaults.Item(cboItem.SelectedIndex)

        ' Setting SelectedIndex raises SelectedIndexChanged, which runs SetPaidWhen and shows the
        ' fields the stored Paid When needs.
        txtInsurance.Text = objInsuranceDefault.Premium
        cboPaidWhen.SelectedIndex = objInsuranceDefault.PaidWhen
        If txtPeriods.Text = vbNullString Or txtPeriods.Text = "0" Then txtPeriods.Text = "1"
        If txtSpread.Text = vbNullString Or txtSpread.Text = "0" Then txtSpread.Text = "1"
        Exit Sub
err_Renamed:
    End Sub

    ''' <summary>
    ''' Resets to First Installment with all numbers at zero, and SetOptions then hides Periods and
    ''' Spread Over for that choice.
    ''' </summary>
    Private Sub ClearEntry()
        On Error Resume Next

        Me.cboItem.Text = ""
		Me.cboPaidWhen.SelectedIndex = 0

        txtInsurance.Text = 0
        txtPeriods.Text = 0
        txtSpread.Text = 0
        SetOptions()
    End Sub

	''' <summary>
	''' Builds a new insurance from the fields, where Val turns text it cannot read into 0; a
	''' premium of "250.5" is stored as 250.5. It is added to the loan under a new GUID key and the
	''' list is rebuilt.
	''' </summary>
	Public Sub AddInsurance()
		Dim objInsurance As New LoanEngineNET.Insurance

        On Error GoTo err_Renamed

		With objInsurance
			' With no Paid When chosen, the item is saved as paid with the first installment.
			If Me.cboPaidWhen.SelectedIndex = -1 Then
				.PaidWhen = LoanEngineNET.Loan.PaidWhenEnum.First_Installment
			Else
				.PaidWhen = Me.cboPaidWhen.SelectedIndex
			End If

			.Name = Trim(Me.cboItem.Text)
            .Premium = CDec(ParsePremium(Me.txtInsurance.Text))
            .Period = Val(Me.txtPeriods.Text)
            .Spread = Val(Me.txtSpread.Text)
            .ItemKey = GetGUID()
        End With

        mobjLoan.Insurances.Add(objInsurance, objInsurance.ItemKey)

        LoadData()

        Exit Sub
err_Renamed:
    End Sub

    ''' <summary>
    ''' Each selected row is removed from the loan by its key, or by its position when it has none,
    ''' and then from the list.
    ''' </summary>
    Public Sub RemoveInsurance()
        On Error Resume Next

        If lsvItems.FocusedItem Is Nothing Then Exit Sub


        Dim itmX As System.Windows.Forms.ListViewItem
        For Each itmX In lsvItems.Items
            If itmX.Selected Then
                If itmX.Name = vbNullString Then
                    mobjLoan.Insurances.Remove(itmX.Index)
                Else
                    mobjLoan.Insurances.Remove(itmX.Name)
                End If
                lsvItems.Items.RemoveAt(itmX.Index)
            End If
        Next itmX
        lsvItems.Refresh()
    End Sub

    ''' <summary>
    ''' Builds a fresh insurance from the fields and amends the loan entry under the focused row's
    ''' key, keeping that key so the row and the insurance stay linked. Only the row is updated, not
    ''' the whole list.
    ''' </summary>
    Public Sub EditInsurance()
        Dim objInsurance As New LoanEngineNET.Insurance
        On Error GoTo err_Renamed

        If lsvItems.FocusedItem Is Nothing Then Exit Sub

        Dim itmX As System.Windows.Forms.ListViewItem
        itmX = lsvItems.FocusedItem

        With objInsurance
            If Me.cboPaidWhen.SelectedIndex = -1 Then
                .PaidWhen = LoanEngineNET.Loan.PaidWhenEnum.First_Installment
            Else
                .PaidWhen = Me.cboPaidWhen.SelectedIndex
            End If

            .Name = Trim(Me.cboItem.Text)
            .Premium = CDec(ParsePremium(Me.txtInsurance.Text))
            .Period = Val(Me.txtPeriods.Text)
            .Spread = Val(Me.txtSpread.Text)
            .ItemKey = itmX.Name
        End With

        mobjLoan.Insurances.Amend(objInsurance, itmX.Name)

        UpdateLine(objInsurance, itmX)
        SetOptions()

        Exit Sub
err_Renamed:
    End Sub

    Private Function ParsePremium(ByVal strText As String) As Double
        Dim dblValue As Double
        If Double.TryParse(strText, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, dblValue) Then Return dblValue
        Return Val(strText)
    End Function

    Private Sub SetOptions()
        SetPaidWhen()
        SetCommandButtons()
    End Sub

    ''' <summary>
    ''' Finds the focused row's insurance by its key, or by position when the row has no key, and
    ''' copies it into the fields.
    ''' </summary>
    Private Sub PopulateEdit()
		Dim objInsurance As New LoanEngineNET.Insurance

		On Error GoTo err_Renamed

		If Me.lsvItems.FocusedItem Is Nothing Then Exit Sub

		If Me.lsvItems.FocusedItem.Name = vbNullString Then
            objInsurance = mobjLoan.Insurances.Item(Me.lsvItems.FocusedItem.Index)
        Else
            objInsurance = mobjLoan.Insurances.Item(Me.lsvItems.FocusedItem.Name)
        End If

		With objInsurance
            Me.cboItem.Text = .Name
			' Selecting Paid When here raises SelectedIndexChanged, which shows or hides Periods
			' and Spread Over to match the loaded item.
			Me.cboPaidWhen.SelectedIndex = .PaidWhen
			Me.txtInsurance.Text = .Premium
			Me.txtPeriods.Text = .Period
			Me.txtSpread.Text = .Spread
        End With
        Exit Sub
err_Renamed:
    End Sub

    Public Sub CancelEdit()
		SetEdit((False))
	End Sub


	''' <summary>
	''' Enables or disables the entry fields together with the save and cancel ticks; the reload
	''' tick and the list buttons are left as they are.
	''' </summary>
	Public Sub SetEdit(Optional ByRef Editing As Boolean = True)

        If Editing Then
            Me.cboItem.Enabled = True
            Me.cboPaidWhen.Enabled = True
            Me.txtInsurance.Enabled = True
            Me.txtPeriods.Enabled = True
            Me.txtSpread.Enabled = True
            Me.cmdTick(1).Enabled = True
            Me.cmdTick(2).Enabled = True
        Else
            Me.cboItem.Enabled = False
            Me.cboPaidWhen.Enabled = False
            Me.txtInsurance.Enabled = False
            Me.txtPeriods.Enabled = False
            Me.txtSpread.Enabled = False
            Me.cmdTick(1).Enabled = False
            Me.cmdTick(2).Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears both columns and rows, so callers must add rows after calling it; the three columns
    ''' match the subitem positions used by PopulateLine and UpdateLine.
    ''' </summary>
    Private Sub SetListView()
        Me.lsvItems.Columns.Clear()
		Me.lsvItems.Items.Clear()


        Me.lsvItems.View = System.Windows.Forms.View.Details

        Me.lsvItems.Columns.Add("Name", 150)
        Me.lsvItems.Columns.Add("Premium", 100)
        Me.lsvItems.Columns.Add("Paid When", 150)

    End Sub


    ''' <summary>
    ''' Refreshes the edit and delete buttons on each key; a key whose code is 0 is marked handled.
    ''' </summary>
    Private Sub txtPeriods_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPeriods.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        SetCommandButtons()

        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then e.Handled = True
    End Sub
End Class
