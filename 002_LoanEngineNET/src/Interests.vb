Public Class Interests
    Inherits EngineCollectionBase
    '**********************************************************************
    ' Dump
    '   Dump to disk the contents of this collection.
    '**********************************************************************
    Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
        ' Writes the same kind of delimited dump as the profile collection, but with seven
        ' fields per interest. A blank path writes nothing.
        Dim objInterest As Interest
        Dim strRecord As String
        Dim intFileNum As Short

        If Trim(FilePathName) = "" Then
            Exit Sub
        Else
            ' Delimiter is ByRef, so cutting it to one character also changes the caller's
            ' variable, and an empty delimiter runs the fields together.
            Delimiter = Left(Delimiter, 1)
            intFileNum = FreeFile()
            ' Append mode keeps earlier content, so every call adds its own header line before
            ' its records.
            FileOpen(intFileNum, FilePathName, OpenMode.Append)
        End If
        Try

        strRecord = GetDumpHeader(Delimiter)
        PrintLine(intFileNum, strRecord)

        For Each objInterest In List
            strRecord = ""
            ' The fields follow the header order. Interest 5 in profile 2 begins "5,2," and
            ' then gives its name, period, rate, type and date, each converted to text.
            strRecord = objInterest.InterestId

            strRecord = strRecord & Delimiter & objInterest.ProfileID

            strRecord = strRecord & Delimiter & objInterest.Name

            strRecord = strRecord & Delimiter & objInterest.Period

            strRecord = strRecord & Delimiter & objInterest.InterestRate

            strRecord = strRecord & Delimiter & objInterest.InterestType

            strRecord = strRecord & Delimiter & objInterest.InterestDate
            PrintLine(intFileNum, strRecord)
        Next objInterest

        Finally
        FileClose(intFileNum)
        End Try
    End Sub
    '**********************************************************************
    ' GetDumpHeader
    '   Build delimeted header, lending itself to a pipe output stream.
    '**********************************************************************
    Public Function GetDumpHeader(Optional ByRef Delimiter As String = ",") As String
        Dim strTemp As String

        ' These column names must stay in step with the fields written by Dump.
        strTemp = "InterestId"

        strTemp = strTemp & Delimiter & "ProfileID"

        strTemp = strTemp & Delimiter & "Name"

        strTemp = strTemp & Delimiter & "Period"

        strTemp = strTemp & Delimiter & "InterestRate"

        strTemp = strTemp & Delimiter & "InterestType"

        strTemp = strTemp & Delimiter & "InterestDate"

        GetDumpHeader = strTemp
    End Function
    '**********************************************************************
    ' Load
    '   Load all Interests.
    '**********************************************************************
    Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
        On Error GoTo ErrorHandler
        Dim objInterestTemplate As Interest
        Dim objInterest As Interest
        Dim blnLimit As Boolean
        Dim intCount As Integer

        objInterestTemplate = New Interest
        ' Clearing first means a failed or empty load still leaves the collection empty. A
        ' non-empty strSQL replaces the default table open.
        Me.Clear()

        If strSQL <> "" Then
            objInterestTemplate.SQL = strSQL
        Else
            Call objInterestTemplate.OpenTable()
        End If

        ' Any nonzero limit caps the load. For example, 2 stops after two rows, a negative
        ' value stops after one row, and zero loads every row.
        If lngLimit Then blnLimit = True

        intCount = 0
        With objInterestTemplate
            'BOF And EOF is True when there are no records
            If .BOF And .EOF Then
                ' With no rows the recordset is released and the routine leaves here, before
                ' the template is released.
                Call .Declass()
                Exit Sub
            End If

            .MoveFirst()
            Do While Not .EOF
                objInterest = New Interest
                ' Each row becomes a separate copy, stored under a GetGUID key that is also
                ' kept on the item as ItemKey.
                objInterest = .CopyObject
                objInterest.ItemKey = GetGUID
                Me.Add(objInterest, objInterest.ItemKey)
                .MoveNext()
                intCount += 1
                'Safety net in case .MoveNext doesn't kick us out	
                If blnLimit And (intCount >= lngLimit) Then Exit Do
            Loop
            Call .Declass()
        End With

ErrorHandlerExit:
        objInterestTemplate = Nothing
        Exit Sub

ErrorHandler:
        ' Errors are raised again as vbObjectError + 10, with the original number and
        ' description in the message.
        Call Err.Raise(vbObjectError + 10, "Interests.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorHandlerExit

    End Sub
    '**********************************************************************
    ' LoadInterests
    '   Load all Interests with customer parameters
    '**********************************************************************
    Public Function LoadInterests(ByRef ProfileID As Integer, Optional ByRef lngLimit As Integer = 0) As Boolean
        On Error GoTo ErrorHandler
        Dim objInterestTemplate As Interest
        Dim objInterest As Interest
        Dim blnLimit As Boolean
        Dim intCount As Integer

        objInterestTemplate = New Interest
        ' The collection is always cleared, then filled only with rows for one profile.
        ' ProfileID 12 gives "SELECT * FROM Interests WHERE ProfileID = 12".
        Me.Clear()

        objInterestTemplate.SQL = ("SELECT * FROM Interests WHERE ProfileID = " & ProfileID)

        ' The limit behaves as it does in Load: zero means no cap, and a negative value stops
        ' after one row.
        If lngLimit Then blnLimit = True

        intCount = 0
        With objInterestTemplate
            'BOF And EOF is True when there are no records
            If .BOF And .EOF Then
                ' When no rows match, the function returns False and the collection stays
                ' empty.
                Call .Declass()
                Exit Function
            End If

            .MoveFirst()
            Do While Not .EOF
                objInterest = New Interest
                objInterest = .CopyObject
                objInterest.ItemKey = GetGUID
                Me.Add(objInterest, objInterest.ItemKey)
                .MoveNext()
                intCount += 1
                'Safety net in case .MoveNext doesn't kick us out	
                If blnLimit And (intCount >= lngLimit) Then Exit Do
            Loop
            Call .Declass()
            ' The result is True only when at least one interest was added. With a limit, the
            ' count never goes past it.
            If intCount > 0 Then LoadInterests = True
        End With

ErrorHandlerExit:
        objInterestTemplate = Nothing
        Exit Function

ErrorHandler:
        Call Err.Raise(vbObjectError + 10, "Interests.LoadInterests", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorHandlerExit

    End Function
    '**********************************************************************
    ' Save
    '   Save all Interests.
    '**********************************************************************
    Public Sub Save(Optional ByRef ProfileID As Integer = 0)
        On Error GoTo ErrorHandler
        Dim objInterestTemplate As Interest
        Dim objInterest As Interest

        objInterestTemplate = New Interest

        For Each objInterest In List
            ' A nonzero ProfileID is stamped onto every item before saving, so all the
            ' interests end up under that profile in memory and in the saved rows. Zero keeps
            ' each item's own value.
            If ProfileID <> 0 Then objInterest.ProfileID = ProfileID
            objInterestTemplate = objInterest.CopyObject
            ' Items are written one at a time through the template's Update, and the first
            ' failure stops the rest.
            Call objInterestTemplate.Update()
        Next objInterest

ErrorHandlerExit:
        Exit Sub

ErrorHandler:
        Call Err.Raise(vbObjectError + 10, "Interests.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorHandlerExit

    End Sub
    '**********************************************************************
    ' Delete
    '   Delete all Interests belonging to a parent.
    '**********************************************************************
    Public Function Delete(Optional ByRef LoanID As Integer = 0) As Boolean
        On Error GoTo ErrorHandler
        Dim lngRecordsAffected As Integer

        With gdbMain
            ' The second argument of Execute receives how many rows the statement removed.
            ' The argument is a profile ID (Loan.DeleteInterests passes one); with the default of 0,
            ' rows whose ProfileID is 0 are targeted.
            .Execute("DELETE FROM Interests WHERE ProfileID = " & LoanID, lngRecordsAffected)
        End With
        ' The result is True only when at least one row was deleted, and False when nothing
        ' matched.
        If lngRecordsAffected > 0 Then Delete = True

ErrorHandlerExit:
        Exit Function

ErrorHandler:
        ' Errors are raised again as vbObjectError + 10, with the original number and
        ' description.
        Call Err.Raise(vbObjectError + 10, "Interests.Delete", "Data Engine Misbehaved on Delete, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorHandlerExit

    End Function
    '**********************************************************************
End Class
