Imports LoanEngineNET
Imports Microsoft.VisualBasic.Compatibility

Friend Class frmCustomInstallments
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set on Load and cleared on the first Activated, so the list fills and focus moves to the
    ''' name box only once, not every time the dialog regains focus.
    ''' </summary>
    Private mblnFormLoad As Boolean
    Private mobjLoan As Loan

    ''' <summary>
    ''' Must be set before the dialog is first activated; while it is Nothing, loading and adding
    ''' both exit without doing anything.
    ''' </summary>
    Property Loan() As Loan
        Get
            Loan = mobjLoan
        End Get
        Set(ByVal Value As Loan)
            mobjLoan = Value
        End Set
    End Property

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        AddInstallments()
    End Sub

    Private Sub frmCustomInstallments_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Errors from loading the list or setting focus are ignored, and the handler carries on.
        On Error Resume Next

        If mblnFormLoad Then
            mblnFormLoad = False
            LoadData()
            txtName.Focus()
        End If

    End Sub

    Private Sub frmCustomInstallments_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        mblnFormLoad = True
    End Sub

    Private Sub AddInstallments()
        If mobjLoan Is Nothing Then Exit Sub

        Dim curAmount As Decimal
        Dim intStart As Integer
        Dim intFrequency As Integer

        ' Val reads only the leading numeric part with a period as the decimal mark, so "12.5abc"
        ' gives 12.5 and empty or non-numeric text gives 0.
        curAmount = CDec(Val(txtAmount.Text))
        ' The NumericUpDown controls keep their default range of 0 to 100 with no decimals, so
        ' start and count stay within that range.
        intStart = CInt(Val(txtStart.Text))

        intFrequency = CInt(Val(txtNumberOfInstallment.Text))
        'in case they are using frequency for every installment

        mobjLoan.AddFixedInstallments(curAmount, intStart, intFrequency, , txtName.Text)

        ' The main calculator is refreshed after every add, before this dialog closes.
        frmCalculator.LoadProfile()

        Me.Close()
    End Sub


    Private Sub LoadData()
        If mobjLoan Is Nothing Then Exit Sub

        LoadProfile()

    End Sub

    ''' <summary>
    ''' Clears and rebuilds every row from the loan's full installment set, so repeated calls never
    ''' duplicate rows; it does not check for a missing loan itself.
    ''' </summary>
    Public Sub LoadProfile()
        Dim objInstallments As New Installments
        Dim objInstallment As Installment
        Dim lviTemp As ListViewItem
        Dim intCounter As Short '=internal installment #

        lsvInstallments.Items.Clear()

        intCounter = 1

        objInstallments = mobjLoan.BuildTotalInstallments()

        For Each objInstallment In objInstallments

            lviTemp = lsvInstallments.Items.Add(CStr(objInstallment.Period))
            lviTemp.Tag = CStr(objInstallment.Period)
            'used for updating

            If lviTemp.SubItems.Count > 1 Then
                lviTemp.SubItems.Item(1).Text = CStr(objInstallment.Amount)
            Else
                ' A freshly added item holds only its own text as subitem 0, so the insert
                ' branches fill columns 1 to 3 in order.
                lviTemp.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, CStr(objInstallment.Amount)))
            End If

            If lviTemp.SubItems.Count > 2 Then
                ' Short Date follows the current culture's date pattern.
                lviTemp.SubItems.Item(2).Text = CStr(VB6.Format(objInstallment.DueDate, "Short Date"))
            Else
                lviTemp.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, CStr(VB6.Format(objInstallment.DueDate, "Short Date"))))
            End If

            If lviTemp.SubItems.Count > 3 Then
                lviTemp.SubItems.Item(3).Text = CStr(objInstallment.Name)
            Else
                lviTemp.SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, CStr(objInstallment.Name)))
            End If

        Next


    End Sub

End Class
