Public Class InterestProfiles
    Inherits EngineCollectionBase
    '**********************************************************************
    ' Dump
    '   Dump to disk the contents of this collection.
    '**********************************************************************
    Public Sub Dump(ByRef FilePathName As String, Optional ByRef Delimiter As String = ",")
        ' Appends a header line and then one line per profile, in collection order, to the
        ' given file. A blank or all-space path writes nothing and opens no file.
        Dim objInterestProfile As InterestProfile
        Dim strRecord As String
        Dim intFileNum As Short

        If Trim(FilePathName) = "" Then
            Exit Sub
        Else
            ' Delimiter is passed ByRef, so cutting it to its first character also changes the
            ' caller's variable. For example, "|;" becomes "|". An empty delimiter stays
            ' empty, and the fields then run together with no separator.
            Delimiter = Left(Delimiter, 1)
            intFileNum = FreeFile()
            ' Append mode keeps what the file already holds. Dumping twice to the same file
            ' therefore gives two header lines, each followed by its own block of records.
            FileOpen(intFileNum, FilePathName, OpenMode.Append)
        End If
        Try

        strRecord = GetDumpHeader(Delimiter)
        PrintLine(intFileNum, strRecord)

        For Each objInterestProfile In List
            strRecord = ""
            ' Fields are joined in the same order that GetDumpHeader names them, and each
            ' value is turned into text by implicit conversion. A profile with ID 4 starts its
            ' line as "4," followed by its name, the delimiter and its DateStamp.
            strRecord = objInterestProfile.ProfileID

            strRecord = strRecord & Delimiter & objInterestProfile.Name

            strRecord = strRecord & Delimiter & objInterestProfile.DateStamp
            PrintLine(intFileNum, strRecord)
        Next objInterestProfile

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

        ' The column names and their order must match the fields Dump writes, so a change to
        ' either routine needs the same change in the other.
        strTemp = "ProfileID"

        strTemp = strTemp & Delimiter & "Name"

        strTemp = strTemp & Delimiter & "DateStamp"

        GetDumpHeader = strTemp
    End Function
    '**********************************************************************
    ' Load
    '   Load all InterestProfiles.
    '**********************************************************************
    Public Sub Load(Optional ByRef strSQL As String = "", Optional ByRef lngLimit As Integer = 0)
        On Error GoTo ErrorHandler
        Dim objInterestProfileTemplate As InterestProfile
        Dim objInterestProfile As InterestProfile
        Dim blnLimit As Boolean
        Dim intCount As Integer

        objInterestProfileTemplate = New InterestProfile
        ' The collection is emptied before the query runs, so afterwards it holds only the new
        ' rows, even when nothing matches. A non-empty strSQL is assigned to the template;
        ' otherwise the template's OpenTable is called.
        Me.Clear()

        If strSQL <> "" Then
            objInterestProfileTemplate.SQL = strSQL
        Else
            Call objInterestProfileTemplate.OpenTable()
        End If

        ' Any nonzero limit turns the cap on. With a limit of 3 and five rows, three profiles
        ' are loaded. A negative limit stops after the first row, since a count of 1 already
        ' meets it. Zero loads every row.
        If lngLimit Then blnLimit = True

        intCount = 0
        With objInterestProfileTemplate
            'BOF And EOF is True when there are no records
            If .BOF And .EOF Then
                ' With no rows the routine releases the template and returns here, leaving
                ' the collection empty.
                Call .Declass()
                Exit Sub
            End If

            .MoveFirst()
            Do While Not .EOF
                objInterestProfile = New InterestProfile
                ' Each row is copied into its own object. It is keyed by a GetGUID value that
                ' is also stored on the item as ItemKey, so the key it was added under can be
                ' read back from the item.
                objInterestProfile = .CopyObject
                objInterestProfile.ItemKey = GetGUID
                Me.Add(objInterestProfile, objInterestProfile.ItemKey)
                .MoveNext()
                intCount += 1
                'Safety net in case .MoveNext doesn't kick us out	
                If blnLimit And (intCount >= lngLimit) Then Exit Do
            Loop
            Call .Declass()
        End With

ErrorHandlerExit:
        objInterestProfileTemplate = Nothing
        Exit Sub

ErrorHandler:
        ' Any failure is raised again as error vbObjectError + 10. Its text carries the
        ' original number and description, such as "Error Number: [13]" followed by a
        ' Description line.
        Call Err.Raise(vbObjectError + 10, "InterestProfiles.Load", "Data Engine Misbehaved on Load, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorHandlerExit

    End Sub
    '**********************************************************************
    ' Save
    '   Save all InterestProfiles.
    '**********************************************************************
    Public Sub Save(Optional ByRef ProfileID As Integer = 0)
        On Error GoTo ErrorHandler
        Dim objInterestProfileTemplate As InterestProfile
        Dim objInterestProfile As InterestProfile

        objInterestProfileTemplate = New InterestProfile

        For Each objInterestProfile In List
            objInterestProfileTemplate = objInterestProfile.CopyObject
            ' Each item is copied into the template, and the template's Update writes it.
            ' Items are saved one by one, and a failure jumps to the handler, so the remaining
            ' items are not saved.
            Call objInterestProfileTemplate.Update()
        Next objInterestProfile

ErrorHandlerExit:
        Exit Sub

ErrorHandler:
        Call Err.Raise(vbObjectError + 10, "InterestProfiles.Save", "Data Engine Misbehaved on Save, Error Number: [" & Err.Number & "]" & vbNewLine & "Description: " & Err.Description)
        Resume ErrorHandlerExit

    End Sub
    '**********************************************************************
End Class
