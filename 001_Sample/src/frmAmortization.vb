Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports LoanEngineNET

''' <summary>
''' Shows a loan's repayment schedule as one list row per period, with columns for period, balance,
''' installment, interest and principal reduction. The Load handler builds the columns and raises a
''' flag. The first Activated event clears that flag and fills the rows, so the loan must be
''' assigned through the Loan property before the window is first shown. LoadInstallments walks the
''' periods, takes each period's figures from the loan object, keeps a running balance, and formats
''' each amount with FixDecimalPlace.
''' </summary>
Friend Class frmAmortization
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set True in Load and cleared on the first Activated, so the schedule is filled only once,
	''' even though Activated fires every time the window regains focus.
	''' </summary>
	Private mblnFormLoad As Boolean
	Private mobjLoan As Loan


  ''' <summary>
  ''' Assigning a loan after the window has been activated does not refill the list; the caller must
  ''' call LoadInstallments again.
  ''' </summary>
  Public Property Loan() As Loan
    Get
      Return mobjLoan
    End Get
    Set(ByVal Value As Loan)
      mobjLoan = Value
    End Set
  End Property

  Private Sub frmAmortization_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
    ' Without this flag, every switch back to the window would clear and rebuild the whole list.
    If mblnFormLoad Then
      mblnFormLoad = False
      LoadData()
    End If
  End Sub

  Private Sub frmAmortization_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    ' Columns must exist before LoadInstallments adds sub-items; setting up in Load ensures they
    ' come before the first Activated.
    mblnFormLoad = True
    SetListView()

  End Sub


  Private Sub LoadData()
    If mobjLoan Is Nothing Then Exit Sub
    LoadInstallments()
  End Sub


  Private Sub frmAmortization_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
    ' On Error Resume Next
    lsvItems.Height = Me.ClientRectangle.Height
    ' Runs on every resize, keeping the list as large as the window's client area.
    lsvItems.Width = Me.ClientRectangle.Width

  End Sub
  Public Sub LoadInstallments()
    Dim dblAmountLeft As Decimal
    Dim intPeriod As Integer
    Dim dblPeriodInstallment As Decimal
    Dim dblPeriodCharges As Decimal
    Dim dblTotalInstallments As Decimal
    Dim dblPrincipalDue As Decimal
    Dim lstItem As System.Windows.Forms.ListViewItem
    Dim intNumOfPeriods As Integer
    Dim dblInterestonBalance As Decimal
    Dim strCurrencySymbol As String
    Dim strAmountLeft As String  'UPGRADE_WARNING: Set a string variable marked as As Any to another data type. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="690B6E61-16AE-47B0-AEC8-C8BC601D3C71"'
    Dim strPeriodInstallment, strInterestOnBalance, strPrincipalDue As String  'UPGRADE_WARNING: Set a string variable marked as As Any to another data type. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="690B6E61-16AE-47B0-AEC8-C8BC601D3C71"'
    Dim dblRunningPrincipalDue As Decimal
    Dim dblTotalPeriodCharges, dblPeriodTransactions, dblPeriodTransactionsInterest As Decimal

    ' The list is cleared before the null check, so calling with no loan leaves an empty list.
    lsvItems.Items.Clear()
    If mobjLoan Is Nothing Then Exit Sub
    strCurrencySymbol = ""
    ' Hiding the list while rows are added avoids a repaint for each row; it is shown again after
    ' the loop.
    lsvItems.Visible = False
    ' UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    'First we want to have the amount of credit for the loan
    ' we will store it in dblAmountLeft
    dblAmountLeft = mobjLoan.CalcAmountOfCredit

    If mobjLoan.Balloon Then
      ' With a balloon, the schedule ends one period after BalloonPeriod. For example,
      ' BalloonPeriod 24 gives rows up to period 25, and that last row uses BalloonAmount as its
      ' installment.
      intNumOfPeriods = mobjLoan.BalloonPeriod + 1
    Else
      intNumOfPeriods = mobjLoan.Periods
    End If

    ' If FirstInstallmenetPeriod is greater than intNumOfPeriods, the loop body never runs and the
    ' list stays empty.
    For intPeriod = mobjLoan.FirstInstallmenetPeriod To intNumOfPeriods
      'Need this in case that user wants to Cancel process midway
      System.Windows.Forms.Application.DoEvents()
      If Me.IsDisposed OrElse lsvItems.IsDisposed Then
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
      End If
      ' add period number to Listview
      lstItem = lsvItems.Items.Add(intPeriod)
      ' The Tag keeps the period number as text.
      lstItem.Tag = CStr(intPeriod)

      If mobjLoan.Balloon Then
        If intPeriod = mobjLoan.BalloonPeriod + 1 Then
          dblInterestonBalance = mobjLoan.CalcInterestOnBalance(intPeriod)
          dblPeriodInstallment = mobjLoan.BalloonAmount
        Else
          dblInterestonBalance = mobjLoan.CalcInterestOnBalance(intPeriod)
          dblPeriodInstallment = mobjLoan.CalcPeriodInstallment(intPeriod)
        End If
      Else
        dblInterestonBalance = mobjLoan.CalcInterestOnBalance(intPeriod)
        dblPeriodInstallment = mobjLoan.CalcPeriodInstallment(intPeriod)
      End If

      dblTotalPeriodCharges = mobjLoan.CalcTotalPeriodCharges(intPeriod)
      dblTotalInstallments = dblPeriodInstallment + dblTotalPeriodCharges
      dblPrincipalDue = mobjLoan.CalcPrincipalDue(intPeriod)
      dblPeriodTransactionsInterest = mobjLoan.CalcPeriodTransactionsInterest(intPeriod)
      ' The Interest column adds interest on the period's transactions to interest on the balance.
      dblInterestonBalance = dblInterestonBalance + dblPeriodTransactionsInterest

      ' We also have to see if there were transactions in the current period
      ' in order to know how much money the LOAN overall has borrowed at this stage
      dblPeriodTransactions = mobjLoan.CalcTotalPeriodTransactions(intPeriod)
      ' Charges cancel out, so the reduction equals the installment minus interest. For example,
      ' installment 500, charges 20, interest 120 gives a total of 520 and a reduction of 520 -
      ' 120 - 20 = 380. The balance then grows by the period's transactions and falls by that 380.
      dblRunningPrincipalDue = dblTotalInstallments - dblInterestonBalance - dblTotalPeriodCharges

      ' the current balance is last loan balance + current transactions minus the
      ' reduction of principle we have just calculated.

      dblAmountLeft = dblAmountLeft + dblPeriodTransactions - dblRunningPrincipalDue

      ' An exact zero is shown as "0", not padded to two decimals. strCurrencySymbol is empty, so
      ' other values appear with no prefix.
      If dblAmountLeft = 0 Then
        strAmountLeft = "0"
      Else
        strAmountLeft = strCurrencySymbol & FixDecimalPlace(CDbl(dblAmountLeft), 2, ".")
      End If

      If dblPeriodInstallment = 0 Then
        strPeriodInstallment = "0"
      Else
        strPeriodInstallment = strCurrencySymbol & FixDecimalPlace(CDbl(dblPeriodInstallment), 2, ".")
      End If

      If dblInterestonBalance = 0 Then
        strInterestOnBalance = "0"
      Else
        strInterestOnBalance = strCurrencySymbol & FixDecimalPlace(CDbl(dblInterestonBalance), 2, ".")
      End If


      If dblRunningPrincipalDue = 0 Then
        strPrincipalDue = "0"
      Else
        strPrincipalDue = strCurrencySymbol & FixDecimalPlace(CDbl(dblRunningPrincipalDue), 2, ".")

      End If

      ' A new item holds only its period sub-item (Count 1), so the Insert branches run for fresh
      ' rows. The Item branches only overwrite text where the column already exists.
      If lstItem.SubItems.Count > 1 Then
        lstItem.SubItems.Item(1).Text = strAmountLeft
      Else
        lstItem.SubItems.Insert(1, New Windows.Forms.ListViewItem.ListViewSubItem(Nothing, strAmountLeft))
      End If

      If lstItem.SubItems.Count > 2 Then
        lstItem.SubItems.Item(2).Text = strPeriodInstallment
      Else
        lstItem.SubItems.Insert(2, New Windows.Forms.ListViewItem.ListViewSubItem(Nothing, strPeriodInstallment))
      End If


      If lstItem.SubItems.Count > 3 Then
        lstItem.SubItems.Item(3).Text = strInterestOnBalance
      Else
        lstItem.SubItems.Insert(3, New Windows.Forms.ListViewItem.ListViewSubItem(Nothing, strInterestOnBalance))
      End If

      If lstItem.SubItems.Count > 4 Then
        lstItem.SubItems.Item(4).Text = strPrincipalDue
      Else
        lstItem.SubItems.Insert(4, New Windows.Forms.ListViewItem.ListViewSubItem(Nothing, strPrincipalDue))
      End If


    Next intPeriod

    ' UPGRADE_WARNING: Screen property Screen.MousePointer has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    'UPGRADE_WARNING: Couldn't resolve default property of object lsvItems.Visible. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
    lsvItems.Visible = True

  End Sub
  Private Sub SetListView()
    ' On Error Resume Next

    lsvItems.Columns.Clear()
    lsvItems.Items.Clear()
    ' Widths are given in twips and converted for the screen; at 96 DPI, 750 twips is 50 pixels
    ' and 1100 twips is about 73 pixels.
    lsvItems.Columns.Add("", "Period", CInt(VB6.TwipsToPixelsX(750)))
    lsvItems.Columns.Add("", "Balance", CInt(VB6.TwipsToPixelsX(1100)))
    lsvItems.Columns.Add("", "Installment", CInt(VB6.TwipsToPixelsX(1100)))
    lsvItems.Columns.Add("", "Interest", CInt(VB6.TwipsToPixelsX(1100)))
    lsvItems.Columns.Add("", "Reduction", CInt(VB6.TwipsToPixelsX(1100)))

    ' Columns and sub-items are displayed only in Details view.
    lsvItems.View = System.Windows.Forms.View.Details

  End Sub
  ''' <summary>
  ''' Builds a mask of "0." followed by intDecPlace zeros; for example, 2 places gives "0.00", so
  ''' 1234.567 becomes "1234.57". Zero or negative places gives "0", which rounds to a whole number.
  ''' The period is then replaced by the first character of strDecimalSymbol. Because the argument
  ''' is ByRef, the symbol a caller passes in is overwritten with that single character, or with "."
  ''' when it is empty.
  ''' </summary>
  Public Function FixDecimalPlace(ByRef dblValue As Double, ByRef intDecPlace As Short, Optional ByRef strDecimalSymbol As String = "") As String
    Dim strMask, strTemp As String

    If strDecimalSymbol = "" Then
      strDecimalSymbol = "."
    End If
    strDecimalSymbol = VB.Left(strDecimalSymbol, 1)
    If intDecPlace > 0 Then
      strMask = "0." & New String("0"c, intDecPlace)
    Else
      strMask = "0"
    End If
    strTemp = VB6.Format(dblValue, strMask)
    FixDecimalPlace = Replace(strTemp, ".", strDecimalSymbol)
  End Function

End Class
