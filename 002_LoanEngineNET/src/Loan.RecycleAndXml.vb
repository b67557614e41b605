Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class Loan
	Inherits EngineDataClassBase

    '[ Class Loan ]

    ''' <summary>
    ''' Lists non-recycled loans with the given status, highest LoanID first, and returns True with
    ''' the first match made current when any row matches.
    ''' </summary>
    Public Function SelectByStatus(ByRef StatusID As Integer) As Boolean

        On Error GoTo Err_Handler

        ' Both provider branches build the same text, because 0 and CStr(0) both concatenate as
        ' "0"; for example, StatusID 3 with branch 0 gives "SELECT * FROM Loans WHERE Recycled = 0
        ' AND StatusID = 3 ORDER BY LoanID DESC;".
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Loans WHERE Recycled = " & 0 & " AND StatusID = " & CStr(StatusID) & " ORDER BY LoanID DESC;"
            Else
                SQL = "SELECT * FROM Loans WHERE Recycled = " & 0 & " AND StatusID = " & CStr(StatusID) & " AND BranchID = " & CStr(mlngBranchID) & " ORDER BY LoanID DESC;"
            End If
        Else
            If mlngBranchID = 0 Then
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(0) & " AND StatusID = " & CStr(StatusID) & " ORDER BY LoanID DESC;"
            Else
                SQL = "SELECT * FROM Loans WHERE Recycled = " & CStr(0) & " AND StatusID = " & CStr(StatusID) & " AND BranchID = " & CStr(mlngBranchID) & " ORDER BY LoanID DESC;"
            End If
        End If

        NoMatch = EOF()

        If Not NoMatch Then
            MoveFirst(LoanEngineNET.IDBServer.PropertyRefresh.Refresh_All)
        End If

        SelectByStatus = Not NoMatch

Exit_Procedure:
        Exit Function

Err_Handler:
        Err.Raise(vbObjectError + 10, "Loan.SelectByStatus", "Data Engine Misbehaved on Select, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Procedure
    End Function

    ' Recycles the specified Loan.
    Public Function Recycle(ByRef LoanID As Integer) As Boolean

        On Error GoTo Err_Handler

        Dim lngNoAffected As Integer

        ' The Nothing test comes first, so State is not read on a missing recordset; a closed one
        ' is reopened the same way.
        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If


        ' A LoanID of zero falls back to this loan's own ID, and because the parameter is ByRef
        ' the caller's variable receives that ID.
        If LoanID = 0 Then LoanID = mlngLoanID


        ' Jet is sent -1 as true and Now(), while other providers are sent 1 and
        ' CURRENT_TIMESTAMP; apostrophes in the user name are doubled so the name stays inside its
        ' SQL string literal.
        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            gdbMain.Execute("UPDATE Loans SET Recycled = " & -1 & ", RecycledDate = Now(), RecycledBy = '" & Replace(Functions.GetAuthenticatedUser(), "'", "''") & "' WHERE LoanID = " & CStr(LoanID), lngNoAffected)
        Else
            gdbMain.Execute("UPDATE Loans SET Recycled = " & CStr(1) & ", RecycledDate = CURRENT_TIMESTAMP, RecycledBy = '" & Replace(Functions.GetAuthenticatedUser(), "'", "''") & "' WHERE LoanID = " & CStr(LoanID), lngNoAffected)
        End If


        ' The update runs directly against the database, so the open recordset is requeried to
        ' show the new Recycled value.
        If Not TableTemp Is Nothing Then TableTemp.Requery()

        ' An unknown ID (0 rows) or more than one affected row returns False and raises no event.
        If lngNoAffected = 1 Then
            Recycle = True
            RaiseEvent Changed()
        End If

Exit_Procedure:
        Exit Function

Err_Handler:
        Err.Raise(vbObjectError + 10, "Loan.Recycle", "Data Engine Misbehaved on Recycle, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Procedure

    End Function


    ' Restores the specified recycled Loan.
    Public Function Restore(ByRef LoanID As Integer) As Boolean

        On Error GoTo Err_Handler

        Dim lngNoAffected As Integer

        If TableTemp Is Nothing Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        If TableTemp.State = ADODB.ObjectStateEnum.adStateClosed Then
            OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If


        ' As in Recycle, zero means this loan's own ID and is written back to the caller's
        ' variable.
        If LoanID = 0 Then LoanID = mlngLoanID

        If gstrProvider = "Microsoft.Jet.OLEDB.4.0" Then
            ' Only the Recycled flag is reset; RecycledDate and RecycledBy keep the values written
            ' by Recycle.
            gdbMain.Execute("UPDATE Loans SET Recycled = " & CStr(0) & " WHERE LoanID = " & CStr(LoanID), lngNoAffected)
        Else
            gdbMain.Execute("UPDATE Loans SET Recycled = " & CStr(0) & " WHERE LoanID = " & CStr(LoanID), lngNoAffected)
        End If

        If Not TableTemp Is Nothing Then TableTemp.Requery()

        If lngNoAffected = 1 Then
            Restore = True
            RaiseEvent Changed()
        End If

Exit_Procedure:
        Exit Function

Err_Handler:
        Err.Raise(vbObjectError + 10, "Loan.Restore", "Data Engine Misbehaved on Restore, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Procedure
    End Function

    ' Saves the Loan and its installments as XML.
    Public Sub SaveXML(ByVal FilePathName As String)
        On Error GoTo Err_Handler

        ' An empty path returns without writing anything.
        If FilePathName = "" Then Exit Sub

        Dim newXML As New System.Xml.XmlDocument
        newXML.PreserveWhitespace = True

        ' The root is filled first and attached to the document only at the end, just before
        ' saving.
        Dim root As System.Xml.XmlNode = newXML.CreateNode("element", "Loan", "")

        ' Create XML Elements
        Dim xeLoanID As MSXML.IXMLDOMElement = newXML.CreateNode("element", "LoanID", "")
        Dim xeName As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Name", "")
        Dim xeReference As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Reference", "")
        Dim xeLoanDate As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Date", "")
        Dim xePeriods As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Periods", "")
        Dim xeAmount As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Amount", "")
        Dim xeDeposit As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Deposit", "")
        Dim xeUpFront As MSXML.IXMLDOMElement = newXML.CreateNode("element", "UpFront", "")
        Dim xeAdvance As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Advance", "")
        Dim xeResidual As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Residual", "")
        Dim xeBalloonPeriod As MSXML.IXMLDOMElement = newXML.CreateNode("element", "BalloonPeriod", "")
        Dim xeBalloonAmount As MSXML.IXMLDOMElement = newXML.CreateNode("element", "BalloonAmount", "")
        Dim xeTotalCharges As MSXML.IXMLDOMElement = newXML.CreateNode("element", "TotalCharges", "")
        Dim xeInterest As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Interest", "")
        Dim xeTotalChargeForCredit As MSXML.IXMLDOMElement = newXML.CreateNode("element", "TotalChargeForCredit", "")
        Dim xeTotalAmountPayable As MSXML.IXMLDOMElement = newXML.CreateNode("element", "TotalAmountPayable", "")
        Dim xeAPR As MSXML.IXMLDOMElement = newXML.CreateNode("element", "APR", "")
        Dim xeTotalInstallments As MSXML.IXMLDOMElement = newXML.CreateNode("element", "TotalInstallments", "")

        ' Assign Text to XML Elements
        xeLoanID.text = CStr(mlngLoanID)
        xeName.text = mstrName
        xeReference.text = mstrReference
        ' The "short date" format follows the current culture, so the same loan can give different
        ' date text on different machines.
        xeLoanDate.text = VB6.Format(mdteLoanDate, "short date")
        xePeriods.text = CStr(mlngPeriods)
        xeAmount.text = FormatCurrencyOutput(mcurAmount)
        xeDeposit.text = FormatCurrencyOutput(mcurDeposit)
        xeUpFront.text = FormatCurrencyOutput(mcurUpFrontTotal)
        xeAdvance.text = FormatCurrencyOutput(mcurAdvance)
        xeResidual.text = FormatCurrencyOutput(mcurResidual)
        xeBalloonPeriod.text = CStr(mlngBalloonPeriod)
        xeBalloonAmount.text = FormatCurrencyOutput(mcurBalloonAmount)
        ' The totals are computed when the file is saved, not read from stored fields.
        xeTotalCharges.text = FormatCurrencyOutput(CalcTotalCharges)
        xeInterest.text = FormatCurrencyOutput(mcurInterestCharges)
        xeTotalChargeForCredit.text = FormatCurrencyOutput(CalcTotalChargeForCredit)
        xeTotalAmountPayable.text = FormatCurrencyOutput(CalcTotalAmountPayable)
        ' The APR uses its own rounding and the decimal symbol, followed by "%", and does not pass
        ' through FormatCurrencyOutput, so no currency symbol or zero text is applied.
        xeAPR.text = FixDecimalPlace(mdblAPR, mintAPRRounding, mstrDecimalSymbol) & "%"
        xeTotalInstallments.text = FormatCurrencyOutput(CalcTotalInstallments(Nothing))

        ' Append Child nodes to Loan node
        root.AppendChild(xeLoanID)
        root.AppendChild(xeName)
        root.AppendChild(xeReference)
        root.AppendChild(xeLoanDate)
        root.AppendChild(xePeriods)
        root.AppendChild(xeAmount)
        ' Optional amounts appear only when they are non-zero, and the balloon pair only when
        ' mblnBalloon is set, so readers of the file must handle these elements being absent.
        If mcurDeposit <> 0 Then root.AppendChild(xeDeposit)
        If mcurUpFrontTotal <> 0 Then root.AppendChild(xeUpFront)
        If mcurAdvance <> 0 Then root.AppendChild(xeAdvance)
        If mcurResidual <> 0 Then root.AppendChild(xeResidual)
        If mblnBalloon Then
            root.AppendChild(xeBalloonPeriod)
            root.AppendChild(xeBalloonAmount)
        End If
        root.AppendChild(xeTotalCharges)
        root.AppendChild(xeInterest)
        root.AppendChild(xeTotalChargeForCredit)
        root.AppendChild(xeTotalAmountPayable)
        root.AppendChild(xeAPR)

        ' Installments!
        Dim xeInstallments As MSXML.IXMLDOMElement = newXML.CreateNode("element", "Installments", "")

        Dim objInstallment As Installment
        Dim xeInstallment As MSXML.IXMLDOMElement
        Dim xeID As MSXML.IXMLDOMElement
        Dim xePeriod As MSXML.IXMLDOMElement
        Dim xeDueDate As MSXML.IXMLDOMElement

        ' One Installment element is written for each entry returned by BuildTotalInstallments, in
        ' the order it returns them.
        For Each objInstallment In BuildTotalInstallments
            xeInstallment = newXML.CreateNode("element", "Installment", "")
            xeID = newXML.CreateNode("element", "ID", "")
            xePeriod = newXML.CreateNode("element", "Period", "")
            ' Reusing xeAmount does not touch the loan-level Amount element, which was already
            ' appended to the root above.
            xeAmount = newXML.CreateNode("element", "Amount", "")
            xeDueDate = newXML.CreateNode("element", "DueDate", "")

            ' The ID child is left out when InstallmentId is zero, so such an installment carries
            ' only Period, Amount and DueDate.
            If objInstallment.InstallmentId <> 0 Then
                xeID.text = CStr(objInstallment.InstallmentId)
                xeInstallment.appendChild(xeID)
            End If
            xePeriod.text = objInstallment.Period
            xeAmount.text = FormatCurrencyOutput(objInstallment.Amount)
            xeDueDate.text = VB6.Format(objInstallment.DueDate, "Short Date")

            xeInstallment.appendChild(xePeriod)
            xeInstallment.appendChild(xeAmount)
            xeInstallment.appendChild(xeDueDate)

            xeInstallments.appendChild(xeInstallment)
        Next

        ' The Installments block is placed before TotalInstallments, which is always the last
        ' child of Loan.
        root.AppendChild(xeInstallments)

        ' Append TotalInstallment node to Loan node
        root.AppendChild(xeTotalInstallments)

        newXML.AppendChild(root)

        ' Save writes the whole document to the path and replaces any existing file.
        newXML.Save(FilePathName)

Exit_Procedure:
        Exit Sub

Err_Handler:
        Err.Raise(vbObjectError + 10, "Loan.SaveXML", "Data Engine Misbehaved on SaveXML, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)
        Resume Exit_Procedure
    End Sub

    ''' <summary>
    ''' Returns the amount formatted with the instance's decimal places and decimal symbol, with the
    ''' currency symbol added only when mblnShowCurrencySymbol is set and NoSymbol is False; for
    ''' example, with the symbol "$" shown and a zero specifier of "-", an amount of 0 gives "$-".
    ''' </summary>
    Public Function FormatCurrencyOutput(ByRef curAmount As Decimal, Optional ByVal NoSymbol As Boolean = False) As String

        Dim CurrencySymbol As String 'we handle this here because even the default is supplied in the instance
        CurrencySymbol = ""

        If mblnShowCurrencySymbol And Not NoSymbol Then
            CurrencySymbol = mstrCurrencySymbol
        End If

        ' An empty zero specifier gives the same result as the non-zero path, so the specifier
        ' only changes how a zero amount looks; the Decimal is converted with CDbl before
        ' formatting.
        If curAmount = 0 Then
            If mstrZeroListSpecifier = "" Then
                FormatCurrencyOutput = CurrencySymbol & LoanEngineNET.FixDecimalPlace(CDbl(curAmount), mintDecimalPlaces, mstrDecimalSymbol)
            Else
                FormatCurrencyOutput = CurrencySymbol & mstrZeroListSpecifier
            End If
        Else
            FormatCurrencyOutput = CurrencySymbol & LoanEngineNET.FixDecimalPlace(CDbl(curAmount), mintDecimalPlaces, mstrDecimalSymbol)
        End If
    End Function

    ''' <summary>
    ''' Changed is the only event declared in this class that uses one of these delegates.
    ''' </summary>
    Public Delegate Sub AddedEventHandler()
    Public Delegate Sub CancelledEventHandler()
    Public Delegate Sub ChangedEventHandler()
    Public Delegate Sub DeletedEventHandler()

    ''' <summary>
    ''' The enum values are set explicitly, so each member keeps its number even if members are
    ''' reordered.
    ''' </summary>
    Public Enum InstallmentDueEnum
        End_of_Period = 0
        Start_of_Period = 1
    End Enum

    Public Enum InstallmentRoundingMethodEnum
        No_Rounding = 0
        Round_To_First = 1
        Round_To_Last = 2
    End Enum

    Public Enum InterestMethodEnum
        No_Interest = 0
        Daily_Interest = 1
        Weekly_Interest = 2
        Bi_Weekly_Interest = 3
        Weekly_Interest_4 = 4
        Monthly_Interest = 5
        Monthly_Interest_2 = 6
        Quarterly_Interest = 7
        Monthly_Interest_4 = 8
        Semi_Yearly_Interest = 9
        Yearly_Interest = 10
        Variable_Interest = 11
        Rule_of_78 = 12
    End Enum

    Public Enum InterestModeEnum
        Default_Rate = 0
        Actuarial = 1
        Flat_Rate = 2
        Nil_Interest = 3
    End Enum

    Public Enum InterestStartFromEnum
        Loan_Initial_Date = 0
        Loan_First_Installment = 1
    End Enum

    Public Delegate Sub LoadedEventHandler()
    Public Delegate Sub NotFoundEventHandler()
    Public Delegate Sub NotSavedEventHandler()

    Public Enum PaidWhenEnum
        First_Installment = 0
        Spread_In_Installments = 1
        Last_Installment = 2
        Period_Installment = 3
        Custom_Installment = 4
    End Enum

    Public Enum PeriodEnum
        Daily_Period = 0
        Weekly_Period = 1
        Bi_Weekly_Period = 2
        Weekly_Period_4 = 3
        Monthly_Period = 4
        Monthly_Period_2 = 5
        Quarterly_Period = 6
        Monthly_Period_4 = 7
        Semi_Yearly_Period = 8
        Yearly_Period = 9
        Custom_Period = 10
    End Enum

    Public Delegate Sub ProgressUpdatedEventHandler(ByRef lngProgress As Integer)
    Public Delegate Sub RefreshEventHandler()
    Public Delegate Sub SavedEventHandler()

    Public Enum YearTypeEnum
        Day_Year_365 = 0
        Day_Year_364 = 1
        Day_Year_360 = 2
    End Enum
End Class
