Option Strict Off
Option Explicit On

Imports System

Partial Public Class InsuranceDefaults
	Inherits EngineCollectionBase

	''' <summary>
	''' Appends a header line and then one line per default record to the file. Calling it twice on
	''' the same file writes a second header. Delimiter is ByRef, so cutting it to its first
	''' character also changes the caller's variable. An empty delimiter stays empty, which runs the
	''' fields together.
	''' </summary>
	Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
        Dim objrecord As InsuranceDefault
        Dim strLine As String
        ' FreeFile hands back a file number that is not in use. The same number is used for every
        ' write and for the close below.
        Dim iFileNo As Short

        'Get out if there is no file name...
        If Trim(FilePathName) = "" Then Exit Sub

        'Make sure that we have a delimiter!
        Delimiter = Left(Delimiter, 1)

        'Get a free file number...
        iFileNo = FreeFile()

        'Open the file for appending...
        FileOpen(iFileNo, FilePathName, OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)
        Try

        'Write the header line...
        strLine = GetDumpHeader(Delimiter)
        ' The header is written before the loop, so an empty collection still leaves one header
        ' line in the file.
        PrintLine(iFileNo, strLine)

        'Loop thru the collection, adding a line for each record...
        For Each objrecord In List
            'Initialize...
            strLine = ""
            ' The six columns here must stay in the same order as the names in GetDumpHeader, or
            ' the header will not match the data beneath it.
            strLine = CStr(objrecord.DefaultID)
            strLine = strLine & Delimiter & objrecord.Name
            strLine = strLine & Delimiter & CStr(objrecord.Premium)
            strLine = strLine & Delimiter & CStr(objrecord.Period)
            strLine = strLine & Delimiter & CStr(objrecord.Spread)
            strLine = strLine & Delimiter & CStr(objrecord.PaidWhen)

            'Write the line...
            PrintLine(iFileNo, strLine)
        Next objrecord

        'Close the file...
        Finally
        FileClose(iFileNo)
        End Try
    End Sub

    ''' <summary>
    ''' Joins the six column names with Delimiter, for example ";" gives
    ''' "DefaultID;Name;Premium;Period;Spread;PaidWhen". Unlike Dump, it does not trim Delimiter, so
    ''' a direct call with a longer delimiter uses all of it.
    ''' </summary>
    Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
        Dim strLine As String

        strLine = "DefaultID"
        strLine = strLine & Delimiter & "Name"
        strLine = strLine & Delimiter & "Premium"
        strLine = strLine & Delimiter & "Period"
        strLine = strLine & Delimiter & "Spread"
        strLine = strLine & Delimiter & "PaidWhen"

        GetDumpHeader = strLine
    End Function

    ''' <summary>
    ''' Refills the collection from the caller's SQL, or from the whole table when strSQL is empty.
    ''' Each row becomes one item. A limit of 0 means no limit. Because the check is lngLimit
    ''' &lt;&gt; 0, a negative limit stops after the first row, since a count of 1 is already &gt;=
    ''' -5.
    ''' </summary>
    Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)

        On Error GoTo ErrorHandler

        Dim objInsuranceDefault As InsuranceDefault
        ' objRecord is only the cursor over the result set. Items in the collection come from
        ' CopyObject, never from objRecord itself.
        Dim objRecord As New InsuranceDefault
        Dim bolLimit As Boolean
        Dim lngCount As Integer

        'Empty the collection...
        Me.Clear()

        'Load the Default Record...
        If strSQL <> "" Then
            objRecord.SQL = strSQL
        Else
            ' When no SQL is given, the default record opens its table instead, so the loop reads
            ' every row it holds.
            objRecord.OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'If a limit was specified then remember it...
        If lngLimit <> 0 Then bolLimit = True

        lngCount = 0

        With objRecord
            ' If the result is empty, the Sub exits with the collection already cleared. The
            ' caller then sees an empty list, not an error.
            If .BOF And .EOF Then Exit Sub

            .MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
            Do While Not .EOF

                objInsuranceDefault = New InsuranceDefault
                ' The object CopyObject returns replaces the one just created with New. The
                ' collection stores that returned object, taken from the current row, before the
                ' cursor moves on.
                objInsuranceDefault = CType(.CopyObject, InsuranceDefault)
                ' Every item gets a fresh GUID key, so Add never meets a duplicate key even when
                ' two rows hold the same values.
                objInsuranceDefault.ItemKey = Functions.GetGUID()
                Me.Add(objInsuranceDefault, objInsuranceDefault.ItemKey)

                .MoveNext(IDBServer.PropertyRefresh.Refresh_All)
                lngCount = lngCount + 1
                ' The count is checked after it is increased. With lngLimit = 3, rows 1 to 3 are
                ' added, the count reaches 3, and the loop ends before a fourth row.
                If bolLimit And lngCount >= lngLimit Then Exit Do
            Loop

        End With

ExitHere:
        Exit Sub

ErrorHandler:
        ' The error is raised again to the caller with code vbObjectError + 10, and the message
        ' carries the first error's number and description. Items added before the failure stay in
        ' the collection.
        Err.Raise(vbObjectError + 10, "InsuranceDefaults.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Works the same way as Load, but always reads the whole InsuranceDefaults table, highest
    ''' DefaultID first. A limit of N therefore keeps the N records with the largest DefaultID
    ''' values.
    ''' </summary>
    Public Sub LoadDefaults(Optional ByRef lngLimit As Integer = 0)

        On Error GoTo ErrorHandler

        Dim objInsuranceDefault As InsuranceDefault
        Dim objRecord As New InsuranceDefault
        Dim bolLimit As Boolean
        Dim lngCount As Integer

        'Empty the collection...
        Me.Clear()

        'Open a table and get all the records...
        objRecord.SQL = "SELECT * FROM InsuranceDefaults ORDER BY DefaultID DESC;"

        'If a limit was specified then remember it...
        If lngLimit <> 0 Then bolLimit = True

        lngCount = 0

        With objRecord
            If .BOF And .EOF Then Exit Sub

            .MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
            Do While Not .EOF

                objInsuranceDefault = New InsuranceDefault
                objInsuranceDefault = CType(.CopyObject, InsuranceDefault)
                objInsuranceDefault.ItemKey = Functions.GetGUID()
                Me.Add(objInsuranceDefault, objInsuranceDefault.ItemKey)

                .MoveNext(IDBServer.PropertyRefresh.Refresh_All)
                lngCount = lngCount + 1
                If bolLimit And lngCount >= lngLimit Then Exit Do
            Loop

        End With

ExitHere:
        Exit Sub

ErrorHandler:
        Err.Raise(vbObjectError + 10, "InsuranceDefaults.LoadDefaults", "Data Engine Misbehaved on LoadDefaults, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Writes each entry by calling Update on the object its CopyObject returns. If one Update
    ''' fails, the entries before it are already written, the rest are not, and the error goes to
    ''' the caller.
    ''' </summary>
    Public Sub Save()

        On Error GoTo ErrorHandler

        Dim objOriginalEntry As InsuranceDefault
        Dim objClone As New InsuranceDefault

        For Each objOriginalEntry In Me.List
            objClone = CType(objOriginalEntry.CopyObject, InsuranceDefault)
            objClone.Update()
        Next objOriginalEntry

ExitHere:
        Exit Sub

ErrorHandler:
        Err.Raise(vbObjectError + 10, "InsuranceDefaults.Save", "Data Engine Misbehaved on Save, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitHere

    End Sub
End Class

Partial Public Class Insurances
    Inherits EngineCollectionBase

    ''' <summary>
    ''' Same flow as the defaults Dump, but with eight columns that add the loan and customer
    ''' identifiers in front of the insurance values.
    ''' </summary>
    Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
        Dim objrecord As Insurance
        Dim strLine As String
        Dim iFileNo As Short

        'Get out if there is no file name...
        If Trim(FilePathName) = "" Then Exit Sub

        'Make sure that we have a delimiter!
        Delimiter = Left(Delimiter, 1)

        'Get a free file number...
        iFileNo = FreeFile()

        'Open the file for appending...
        FileOpen(iFileNo, FilePathName, OpenMode.Append, OpenAccess.Default, OpenShare.Default, -1)
        Try

        'Write the header line...
        strLine = GetDumpHeader(Delimiter)
        PrintLine(iFileNo, strLine)

        'Loop thru the collection, adding a line for each record...
        For Each objrecord In List
            'Initialize...
            strLine = ""
            ' The eight columns must stay in the same order as the names in this class's
            ' GetDumpHeader.
            strLine = CStr(objrecord.InsuranceId)
            strLine = strLine & Delimiter & CStr(objrecord.LoanID)
            strLine = strLine & Delimiter & CStr(objrecord.CustomerID)
            strLine = strLine & Delimiter & objrecord.Name
            strLine = strLine & Delimiter & CStr(objrecord.Premium)
            strLine = strLine & Delimiter & CStr(objrecord.Period)
            strLine = strLine & Delimiter & CStr(objrecord.Spread)
            strLine = strLine & Delimiter & CStr(objrecord.PaidWhen)

            'Write the line...
            PrintLine(iFileNo, strLine)
        Next objrecord

        'Close the file...
        Finally
        FileClose(iFileNo)
        End Try
    End Sub

    Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
        Dim strLine As String

        strLine = "InsuranceId"
        strLine = strLine & Delimiter & "LoanID"
        strLine = strLine & Delimiter & "CustomerID"
        strLine = strLine & Delimiter & "Name"
        strLine = strLine & Delimiter & "Premium"
        strLine = strLine & Delimiter & "Period"
        strLine = strLine & Delimiter & "Spread"
        strLine = strLine & Delimiter & "PaidWhen"

        GetDumpHeader = strLine
    End Function

    ''' <summary>
    ''' Same as the defaults Load: clear the list, run the caller's SQL or read the whole table, and
    ''' copy each row into a GUID-keyed item until the limit is reached.
    ''' </summary>
    Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)

        On Error GoTo ErrorHandler

        Dim objInsurance As Insurance
        Dim objRecord As New Insurance
        Dim bolLimit As Boolean
        Dim lngCount As Integer

        'Empty the collection...
        Me.Clear()

        'Load the Default Record...
        If strSQL <> "" Then
            objRecord.SQL = strSQL
        Else
            objRecord.OpenTable("", Structures.CursorType.NonIndexed, "", Structures.CursorPosition.NoRecord)
        End If

        'If a limit was specified then remember it...
        If lngLimit <> 0 Then bolLimit = True

        lngCount = 0

        With objRecord
            If .BOF And .EOF Then Exit Sub

            .MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
            Do While Not .EOF

                objInsurance = New Insurance
                objInsurance = CType(.CopyObject, Insurance)
                objInsurance.ItemKey = Functions.GetGUID()
                Me.Add(objInsurance, objInsurance.ItemKey)

                .MoveNext(IDBServer.PropertyRefresh.Refresh_All)
                lngCount = lngCount + 1
                If bolLimit And lngCount >= lngLimit Then Exit Do
            Loop

        End With

ExitHere:
        Exit Sub

ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurances.Load", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitHere
    End Sub

    ''' <summary>
    ''' Loads only the insurances whose LoanID matches, building the filter by turning the number
    ''' into text. It returns True only when at least one row was added. With lngLimit = 2 and five
    ''' matching rows, two items are loaded and the result is True.
    ''' </summary>
    Public Function LoadInsurances(ByRef LoanID As Integer, Optional ByRef lngLimit As Integer = 0) As Boolean

        On Error GoTo ErrorHandler

        Dim objInsurance As Insurance
        Dim objRecord As New Insurance
        Dim bolLimit As Boolean
        Dim lngCount As Integer

        'Empty the collection...
        Me.Clear()

        'Load the records...
        objRecord.SQL = "SELECT * FROM Insurances WHERE LoanID = " & CStr(LoanID)

        'If a limit was specified then remember it...
        If lngLimit <> 0 Then bolLimit = True

        lngCount = 0

        With objRecord
            ' With no matching rows the function returns its default value, False, and the
            ' collection is left empty.
            If .BOF And .EOF Then Exit Function

            .MoveFirst(IDBServer.PropertyRefresh.Refresh_All)
            Do While Not .EOF

                objInsurance = New Insurance
                objInsurance = CType(.CopyObject, Insurance)
                objInsurance.ItemKey = Functions.GetGUID()
                Me.Add(objInsurance, objInsurance.ItemKey)

                .MoveNext(IDBServer.PropertyRefresh.Refresh_All)
                lngCount = lngCount + 1
                If bolLimit And lngCount >= lngLimit Then Exit Do
            Loop

            ' lngCount counts the items actually added, so this stays False unless the loop ran at
            ' least once.
            If lngCount > 0 Then LoadInsurances = True

        End With

ExitHere:
        Exit Function

ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurances.LoadInsurances", "Data Engine Misbehaved on Load, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitHere
    End Function

    ''' <summary>
    ''' A nonzero LoanID is first written onto every entry in the list, then that entry is saved.
    ''' This lets a list be saved under a given loan. With the default of 0, each entry keeps its
    ''' own LoanID.
    ''' </summary>
    Public Sub Save(Optional ByRef LoanID As Integer = 0)

        On Error GoTo ErrorHandler

        Dim objOriginalEntry As Insurance
        Dim objClone As New Insurance

        For Each objOriginalEntry In Me.List
            ' This changes the list items themselves, not only what is saved, so after the call
            ' they report the new LoanID.
            If LoanID <> 0 Then objOriginalEntry.LoanID = LoanID
            objClone = CType(objOriginalEntry.CopyObject, Insurance)
            objClone.Update()
        Next objOriginalEntry

ExitHere:
        Exit Sub

ErrorHandler:
        Err.Raise(vbObjectError + 10, "Insurances.Save", "Data Engine Misbehaved on Save, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
        Resume ExitHere

    End Sub

	''' <summary>
	''' Deletes every Insurances row for the given loan and returns True only when the database
	''' reports that rows were removed. With the default of 0, the rows deleted are those whose
	''' LoanID is 0. When nothing is deleted, the in-memory list is left as it was.
	''' </summary>
	Public Function Delete(Optional ByRef LoanID As Integer = 0) As Boolean

		Dim lngRecsAffected As Integer

		On Error GoTo ErrorHandler

		'Delete the records...
		gdbMain.Execute("DELETE FROM Insurances WHERE LoanID = " & CStr(LoanID), lngRecsAffected, -1)

		'If the call was a success or failure, let the caller know...
		If lngRecsAffected > 0 Then
            ' Reloading for the same loan clears the list and reads the table again. After the
            ' delete it finds no rows, so the list ends up empty and matches the table.
            Me.LoadInsurances(LoanID)
            Delete = True
        End If

ExitHere:
		Exit Function

ErrorHandler:
		' A failure inside Execute or the reload is raised to the caller with code vbObjectError +
		' 10, so Delete does not return False for that case.
		Err.Raise(vbObjectError + 10, "Insurances.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & CStr(Err.Number) & "]" & vbCrLf & "Description: " & Err.Description)
		Resume ExitHere
	End Function
End Class
