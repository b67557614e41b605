Option Strict Off
Option Explicit On

Public Class Payments
    Inherits EngineCollectionBase

#Region "   Read/Write  "

    ''' <summary>
    ''' Appends rather than overwrites, so each call adds a fresh header row followed by one row per
    ''' payment, and repeated dumps to the same file stack up. A blank or whitespace-only path
    ''' writes nothing.
    ''' </summary>
    Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
        If Trim(FilePathName) = "" Then Exit Sub

        Dim objPayment As Payment
        Dim intFileNum As Short, astrEntry As String

        ' Delimiter is ByRef, so cutting it to its first character also changes the caller's
        ' variable; a delimiter of "||" becomes "|" for the header, for every row and for the
        ' caller.
        Delimiter = Left(Delimiter, 1)
        intFileNum = FreeFile()
        FileOpen(intFileNum, FilePathName, OpenMode.Append)
        Try
        astrEntry = GetDumpHeader(Delimiter)
        PrintLine(intFileNum, astrEntry)

        For Each objPayment In List
            astrEntry = ""
            ' Fields are joined as they stand, with no quoting, in the same order as the header
            ' from GetDumpHeader.
            astrEntry = objPayment.PaymentId
            astrEntry = astrEntry & Delimiter & objPayment.LoanID
            astrEntry = astrEntry & Delimiter & objPayment.CustomerID
            astrEntry = astrEntry & Delimiter & objPayment.Name
            astrEntry = astrEntry & Delimiter & objPayment.Period
            astrEntry = astrEntry & Delimiter & objPayment.Amount
            astrEntry = astrEntry & Delimiter & objPayment.PaymentType
            astrEntry = astrEntry & Delimiter & objPayment.DateStamp
            PrintLine(intFileNum, astrEntry)
        Next objPayment

        Finally
        FileClose(intFileNum)
        End Try

End Sub

    ''' <summary>
    ''' Uses the delimiter without shortening it, so it matches Dump's rows only when given a single
    ''' character, as Dump already ensures.
    ''' </summary>
    Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
        Dim strHeader As String

        strHeader = "PaymentId" & Delimiter & "LoanID" & Delimiter & "CustomerID" & Delimiter & "Name" & Delimiter & "Period" & Delimiter & "Amount" & Delimiter & "PaymentType" & Delimiter & "DateStamp"

        GetDumpHeader = strHeader

End Function

#End Region

#Region "   Methods "

    ''' <summary>
    ''' Rebuilds the collection from either the given SQL or the table opened by OpenTable, copying
    ''' each record of the cursor into a new Payment.
    ''' </summary>
    Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
    On Error GoTo E_Handler
       
        Dim objPayment As Payment
        Dim objMember As Payment = New Payment
        Dim strCursorLocation As String = ""
        Dim enumCursorType As Structures.CursorType = Structures.CursorType.NonIndexed
        Dim strCursorTable As String = ""
        Dim enumCursorPosition As Structures.CursorPosition = Structures.CursorPosition.NoRecord
        Dim bytMaxItems As Boolean
        Dim intCounter As Integer

        ' clear current collection contents
        Me.Clear()

        If strSQL <> "" Then
            objMember.SQL = strSQL
        Else
            Call objMember.OpenTable(strCursorLocation, enumCursorType, strCursorTable, enumCursorPosition)
        End If

        ' set maxitems
        If Not lngLimit = 0 Then
            ' Any non-zero limit is enforced. With a limit of 3, the loop exits after the third
            ' record. With a negative limit, the check is true after the first record, so one
            ' record loads.
            bytMaxItems = True
        End If

        intCounter = 0
        With objMember
            If .BOF And .EOF Then
                ' An empty result leaves the collection cleared.
                Exit Sub
            End If
        
            ' load the recordset
            .MoveFirst()
            While Not objMember.EOF

                ' load the object
                objPayment = New Payment
                objPayment = objMember.CopyObject
                ' Each item gets a new GUID key, so keys are unique within the collection and
                ' unrelated to PaymentId.
                objPayment.ItemKey = Functions.GetGUID
                Add(objPayment, objPayment.ItemKey)
                objMember.MoveNext()

                intCounter = intCounter + 1
                If bytMaxItems And intCounter >= lngLimit Then
                    Exit While
                End If
            End While
        End With

E_Exit:
Exit Sub
E_Handler:
  
    ' Rewraps any failure as error vbObjectError + 10, carrying the original number and
    ' description in the message.
    Err.Raise(vbObjectError + 10, "Payments.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
    Resume E_Exit
   
End Sub

    Public Function LoadPayments(ByRef LoanID As Object, Optional ByRef lngLimit As Integer = 0) As Boolean
    On Error GoTo E_Handler
       
        Dim objPayment As Payment
        Dim objMember As Payment = New Payment
        Dim bytMaxItems As Boolean
        Dim intCounter As Integer

        ' clear current collection contents
        Me.Clear()
        ' CLng makes a non-numeric LoanID raise an error, which the handler rewraps. Rows come
        ' back ordered by Period.
        objMember.SQL = "SELECT * FROM Payments WHERE LoanID = " & CLng(LoanID) & " ORDER By Period ASC;"
       
        ' set maxitems
        If Not lngLimit = 0 Then
            bytMaxItems = True
        End If

        intCounter = 0
        With objMember
            If .BOF And .EOF Then
                Exit Function
            End If
        
            ' load the recordset
            .MoveFirst()
            While Not objMember.EOF

                ' load the object
                objPayment = New Payment
                objPayment = objMember.CopyObject
                objPayment.ItemKey = Functions.GetGUID
                Add(objPayment, objPayment.ItemKey)
                objMember.MoveNext()
                intCounter = intCounter + 1
                If bytMaxItems And intCounter >= lngLimit Then
                    Exit While
                End If
            End While

            ' Returns True only when at least one payment was loaded. An empty result or a failure
            ' leaves the default False.
            If intCounter > 0 Then LoadPayments = True

        End With

E_Exit:
Exit Function
E_Handler:
  
    Err.Raise(vbObjectError + 10, "Payments.LoadPayments", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
    Resume E_Exit

End Function

    ''' <summary>
    ''' A non-zero LoanID is written onto every payment before it is saved, moving the whole list to
    ''' that loan. Zero keeps each payment's own LoanID.
    ''' </summary>
    Public Sub Save(Optional ByRef LoanID As Integer = 0)
    On Error GoTo E_Handler
      
        Dim objPayment As Payment
        Dim objMember As Payment = New Payment
       
        For Each objPayment In List
            If Not LoanID = 0 Then objPayment.LoanID = LoanID
            ' The update runs on a copy made by CopyObject rather than on the list item itself.
            objMember = objPayment.CopyObject
            objMember.Update()
        Next objPayment

E_Exit:
Exit Sub
E_Handler:
  
    Err.Raise(vbObjectError + 10, "Payments.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
    Resume E_Exit

End Sub

    Public Function Delete(Optional ByRef LoanID As Integer = 0) As Boolean
    On Error GoTo E_Handler
       
        Dim lngRecords As Integer

        ' Execute fills lngRecords with the number of rows affected. The default LoanID of 0
        ' targets rows whose LoanID is 0.
        gdbMain.Execute("DELETE FROM Payments WHERE LoanID = " & LoanID, lngRecords)

        If lngRecords > 0 Then
            ' Reloads the collection for that loan, which clears it and refills it from the rows
            ' that remain. Returns True only when some rows were deleted.
            Call LoadPayments(LoanID)
            Delete = True
        End If

E_Exit:
Exit Function
E_Handler:
    
    Err.Raise(vbObjectError + 10, "Payments.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbCrLf & "Description: " & Err.Description)
    Resume E_Exit
    
End Function

#End Region

End Class
