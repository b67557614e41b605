Option Explicit On

Imports ADODB

''' <summary>
''' Holds Installment items keyed by a fresh GUID each; every load clears the collection first, so
''' its contents always reflect only the most recent query.
''' </summary>
Public Class Installments
    Inherits EngineCollectionBase

#Region "Installments Class Private Variables|Constants|Enums"

    Private Const cstTableName As String = "Installments"
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Writes a header line and then one unquoted delimited row per item. A blank or all-space path
    ''' returns without touching any file.
    ''' </summary>
    Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")

        Dim objItem As Installment
        Dim strBuffer As String
        Dim intFilePointer As Short
        '
        If Trim(FilePathName) = "" Then
            Exit Sub
        End If

        ' Only the first character is kept. Because Delimiter is ByRef, the caller's own variable
        ' is shortened too, so "; " comes back as ";".
        Delimiter = Left(Delimiter, 1)

        ' FreeFile hands out a file number not already in use, so this file cannot collide with
        ' others opened the same way.
        intFilePointer = FreeFile()

        ' Append mode keeps any existing content and creates the file if it is absent.
        FileOpen(intFilePointer, FilePathName, OpenMode.Append)
        Try

        ' The header is written on every call, so dumping twice into one file leaves a second
        ' header line between the two sets of rows.
        strBuffer = GetDumpHeader(Delimiter)

        PrintLine(intFilePointer, strBuffer)

        ' The field order here must stay in step with the column order in GetDumpHeader.
        For Each objItem In List

            strBuffer = ""
            strBuffer = CStr(objItem.InstallmentId)
            strBuffer = strBuffer & Delimiter & CStr(objItem.LoanID)
            strBuffer = strBuffer & Delimiter & CStr(objItem.CustomerID)
            strBuffer = strBuffer & Delimiter & CStr(objItem.Name)
            strBuffer = strBuffer & Delimiter & CStr(objItem.Period)
            strBuffer = strBuffer & Delimiter & CStr(objItem.Amount)
            strBuffer = strBuffer & Delimiter & CStr(objItem.Interest)
            strBuffer = strBuffer & Delimiter & CStr(objItem.InstallmentType)
            strBuffer = strBuffer & Delimiter & CStr(objItem.DueDate)

            PrintLine(intFilePointer, strBuffer)

            objItem = Nothing

        Next 'objItem

        Finally
        FileClose(intFilePointer)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the column-name line in the same order Dump writes fields. Unlike Dump, it uses the
    ''' delimiter untruncated, so a two-character delimiter appears whole here.
    ''' </summary>
    Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String

        Dim strBuffer As String

        strBuffer = "InstallmentId"
        strBuffer = strBuffer & Delimiter & "LoanID"
        strBuffer = strBuffer & Delimiter & "CustomerID"
        strBuffer = strBuffer & Delimiter & "Name"
        strBuffer = strBuffer & Delimiter & "Period"
        strBuffer = strBuffer & Delimiter & "Amount"
        strBuffer = strBuffer & Delimiter & "Interest"
        strBuffer = strBuffer & Delimiter & "InstallmentType"
        strBuffer = strBuffer & Delimiter & "DueDate"

        GetDumpHeader = strBuffer

    End Function

    ''' <summary>
    ''' Replaces the contents with rows from strSQL, or from the whole table when strSQL is empty. A
    ''' lngLimit of 0 loads every row.
    ''' </summary>
    Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)

        Dim blnCheckMax As Boolean
        Dim intCount As Integer
        Dim objItem As Installment
        ' An Installment serves as the cursor: setting SQL or calling OpenTable fills it, and
        ' CopyObject yields the Installment for the current row.
        Dim objRS As New Installment

        On Error GoTo Error_Handler

        ' Clearing first means an empty result leaves the collection empty.
        Clear()

        If strSQL <> "" Then
            objRS.SQL = strSQL
        Else
            objRS.OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        ' Any nonzero limit is checked after each add, so a limit of 3 stops after the third row.
        ' A negative limit such as -5 also stops after the first row, because 1 >= -5.
        If lngLimit <> 0 Then
            blnCheckMax = True
        End If

        intCount = 0

        With objRS
            If .BOF And .EOF Then
                'Empty Recordset
            Else
                .MoveFirst(IDBServer.PropertyRefresh.Refresh_All)

                Do While Not .EOF
                    objItem = New Installment
                    objItem = .CopyObject()
                    ' A new GUID per item keeps keys unique even when two rows hold identical
                    ' data.
                    objItem.ItemKey = GetGUID()
                    Me.Add(objItem, objItem.ItemKey)
                    .MoveNext(IDBServer.PropertyRefresh.Refresh_All)
                    intCount = intCount + 1
                    If blnCheckMax And intCount >= lngLimit Then Exit Do
                Loop

            End If
        End With
Error_Handler_Exit:
        Exit Sub

Error_Handler:
        ' Raises a new error carrying the original number and description in its text, naming the
        ' routine that failed.
        Err.Raise(vbObjectError + 10, "Installments.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)

        Resume Error_Handler_Exit

    End Sub

    ''' <summary>
    ''' Loads one loan's installments sorted by Period. It returns True only when at least one row
    ''' was added, so an empty loan and a loan with no rows both return False.
    ''' </summary>
    Public Function LoadInstallments(ByRef LoanID As Object, Optional ByRef lngLimit As Integer = 0) As Boolean

        Dim blnCheckMax As Boolean
        Dim intCount As Integer
        Dim objItem As Installment
        Dim objRS As New Installment

        On Error GoTo Error_Handler
        Clear()

        ' CLng turns LoanID into a whole number before it enters the SQL, so 12.7 becomes 13. A
        ' non-numeric value fails here and is reported through the error handler.
        objRS.SQL = "SELECT * FROM Installments WHERE LoanID = " & CLng(LoanID) & " ORDER By Period ASC;"

        If lngLimit <> 0 Then
            blnCheckMax = True
        End If

        intCount = 0


        With objRS

            If .BOF And .EOF Then

                'Empty Recordset

            Else
                .MoveFirst(IDBServer.PropertyRefresh.Refresh_All)

                Do While Not .EOF
                    objItem = New Installment
                    objItem = .CopyObject()
                    objItem.ItemKey = GetGUID()
                    Me.Add(objItem, objItem.ItemKey)
                    .MoveNext(IDBServer.PropertyRefresh.Refresh_All)
                    intCount = intCount + 1
                    If blnCheckMax And intCount >= lngLimit Then Exit Do
                Loop

                If intCount > 0 Then
                    LoadInstallments = True
                End If

            End If
        End With

Error_Handler_Exit:
        Exit Function

Error_Handler:
        Err.Raise(vbObjectError + 10, "Installments.LoadInstallments", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)

        Resume Error_Handler_Exit

    End Function

    ''' <summary>
    ''' Writes every item back through Update. A nonzero LoanID first reassigns each in-memory item
    ''' to that loan; 0 keeps each item's own LoanID.
    ''' </summary>
    Public Sub Save(Optional ByRef LoanID As Integer = 0)

        Dim objItem As Installment
        Dim objRs As New Installment

        On Error GoTo Error_Handler

        For Each objItem In List
            If LoanID <> 0 Then
                objItem.LoanID = LoanID
            End If
            objRs = objItem.CopyObject()
            objRs.Update()
        Next

Error_Handler_Exit:
        Exit Sub

Error_Handler:
        Err.Raise(vbObjectError + 10, "Installments.Save", "Data Engine Misbehaved on Save, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)

        Resume Error_Handler_Exit

    End Sub

    ''' <summary>
    ''' Deletes all table rows for LoanID, with the affected count returned in intCount. With the
    ''' default of 0, it targets rows whose LoanID is 0.
    ''' </summary>
    Public Function Delete(Optional ByRef LoanID As Integer = 0) As Boolean

        Dim intCount As Integer

        On Error GoTo Error_Handler

        gdbMain.Execute("DELETE FROM Installments WHERE LoanID = " & LoanID, intCount, -1)

        If intCount > 0 Then

            ' Reloading after the delete clears the collection and finds no rows for this loan.
            ' The list therefore ends empty while the function returns True.
            Me.LoadInstallments(LoanID, 0)

            Delete = True
        End If

Error_Handler_Exit:
        Exit Function

Error_Handler:
        Err.Raise(vbObjectError + 10, "Installments.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbNewLine & "Description: " & Err.Description)

        Resume Error_Handler_Exit

    End Function

#End Region

End Class
