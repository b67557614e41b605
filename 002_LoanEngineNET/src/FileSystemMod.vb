Module FileSystemMod


#Region "Registry Locking"

#Region "Locks"

    ''' <summary>
    ''' Records a lock as a system setting in the "Record Locks" category, named table\id with the
    ''' value "True". For example, table "Loans" and id 42 give the key "Loans\42". The id is joined
    ''' as text, so the release call must receive an id that converts to the same text.
    ''' </summary>
    Public Sub WriteRecordLockToRegistry(ByRef TableName As String, ByRef id As Object)
        Dim lstrCategory As String
        Dim lstrKey As String
        Dim lstrValue As String

        lstrCategory = "Record Locks"
        lstrKey = TableName & "\" & id
        lstrValue = "True"

        'ADD the system setting from the registry
        Call SettingsMod.SaveSystemSetting(lstrCategory, lstrKey, lstrValue)


    End Sub
    ''' <summary>
    ''' Deletes the setting built from the same table\id pair; the key format must stay identical to
    ''' the writer's, or the entry is left behind.
    ''' </summary>
    Public Sub ReleaseRecordLockFromRegistry(ByRef TableName As String, ByRef id As Object)
        Dim lstrCategory As String
        Dim lstrKey As String

        lstrCategory = "Record Locks"
        lstrKey = TableName & "\" & id

        'delete the system setting from the registry
        Call SettingsMod.DeleteSystemSetting(lstrCategory, lstrKey)


    End Sub
    ''' <summary>
    ''' Opens the Record Locks key under HKLM (gstrRegRootKey\gstrRegAppKey) for writing. For each
    ''' stored entry, it unlocks the matching Account or Loan through UnLockRecord, then deletes the
    ''' registry entry. Because unlocking comes first, an exception from UnLockRecord ends the loop
    ''' with that entry still present.
    ''' </summary>
    Public Sub ReleaseAllRecordLocksFromRegistry()

        '***use subkey names
        'and delete subkeys
        'that match the names


        Dim objRecord As Object = Nothing

        Dim lRegistryLocksRecordSet As Microsoft.Win32.RegistryKey
        Dim lstrSubkeyAndValue As String = ""
        Dim lstrSubKeysetNames() As String
        Dim lstrSubKeyTable As String = ""
        Dim lstrSubKeyId As String
        Dim lintCount As Integer

        lstrSubKeyId = ""

        '*******check the record locks key in the registry

        lRegistryLocksRecordSet = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\Record Locks", True)

        ' A missing key is treated as having no locks, so nothing is released.
        If lRegistryLocksRecordSet Is Nothing Then Exit Sub

        ' An empty key gives an empty array; UBound is then -1 and the loop body never runs.
        lstrSubKeysetNames = lRegistryLocksRecordSet.GetValueNames

        For lintCount = LBound(lstrSubKeysetNames) To UBound(lstrSubKeysetNames)

            'get the value name - this points to the value INSIDE the subkey
            'get the lock table
            lstrSubkeyAndValue = lstrSubKeysetNames(lintCount)

            ' Text before the first backslash becomes the table and text after it the id, both
            ' trimmed. For example, "Loans\42" splits into "Loans" and "42", and Val later turns
            ' "42" into the number 42.
            lstrSubKeyTable = Trim(Left(lstrSubkeyAndValue, (InStr(1, lstrSubkeyAndValue, "\") - 1)))

            lstrSubKeyId = Trim(Right(lstrSubkeyAndValue, Len(lstrSubkeyAndValue) - (InStr(1, lstrSubkeyAndValue, "\"))))

            'set an object to equal the object type
            Select Case lstrSubKeyTable
                ' Only the tables Accounts and Loans are mapped to record classes.
                Case "Accounts" : objRecord = New Account
                Case "Loans" : objRecord = New Loan
            End Select

            'open the record
            'unlock the record
            'save it and unlock it
            objRecord.UnLockRecord(Val(lstrSubKeyId))

            'remove the subkey lock auto relocks when the record is opened
            'decreased member ids saved with larger index
            'so will not reset ids properly if remvoes from top down !!
            ReleaseRecordLockFromRegistry(lstrSubKeyTable, lstrSubKeyId)

        Next

    End Sub
    ''' <summary>
    ''' DeleteSubKey removes the whole key in one call. It throws if the key is missing or still has
    ''' child subkeys, so callers must expect an exception when no locks exist.
    ''' </summary>
    Public Sub DeleteAllRecordLocksFromRegistry()

        'remove the record locks key from the registry
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\Record Locks")

    End Sub
    ''' <summary>
    ''' Returns True only when the Record Locks key exists, holds at least one value, and all of
    ''' them have been released. When the key is missing or empty, nothing is released and the
    ''' result is False.
    ''' </summary>
    Public Function CheckAndReleaseOpenRecordLocks() As Boolean

        'GET KEY
        Dim lRegistryLocksRecordSet As Microsoft.Win32.RegistryKey

        'got to account for none or subkeys not being present !!
        lRegistryLocksRecordSet = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\Record Locks", True)

        If lRegistryLocksRecordSet Is Nothing Then Exit Function

        ' ValueCount counts values, not subkeys, which matches how the release routine enumerates
        ' entries.
        If lRegistryLocksRecordSet.ValueCount > 0 Then

            ReleaseAllRecordLocksFromRegistry()
            Return True

        End If

    End Function

#End Region

#Region "User Locks"

    ''' <summary>
    ''' Same scheme as the record lock writer, but under "User Record Locks", so user locks and
    ''' record locks are stored and released separately.
    ''' </summary>
    Public Sub WriteUserRecordLockToRegistry(ByRef TableName As String, ByRef id As Object)

        Dim lstrCategory As String
        Dim lstrKey As String
        Dim lstrValue As String

        lstrCategory = "User Record Locks"
        lstrKey = TableName & "\" & id
        lstrValue = "True"

        'ADD the system setting from the registry
        Call SettingsMod.SaveSystemSetting(lstrCategory, lstrKey, lstrValue)


    End Sub
    Public Sub ReleaseUserRecordLockFromRegistry(ByRef TableName As String, ByRef id As Object)
        Dim lstrCategory As String
        Dim lstrKey As String

        lstrCategory = "User Record Locks"
        lstrKey = TableName & "\" & id

        'delete the system setting from the registry
        Call SettingsMod.DeleteSystemSetting(lstrCategory, lstrKey)


    End Sub
    ''' <summary>
    ''' Works the same way as ReleaseAllRecordLocksFromRegistry, but on the User Record Locks key;
    ''' keep both parsers in step if the key format changes.
    ''' </summary>
    Public Sub ReleaseAllUserRecordLocksFromRegistry()

        '***use subkey names
        'and delete subkeys
        'that match the names


        Dim objRecord As Object = Nothing

        Dim lRegistryLocksRecordSet As Microsoft.Win32.RegistryKey
        Dim lstrSubkeyAndValue As String = ""
        Dim lstrSubKeysetNames() As String
        Dim lstrSubKeyTable As String = ""
        Dim lstrSubKeyId As String
        Dim lintCount As Integer

        lstrSubKeyId = ""

        '*******check the user record locks key in the registry

        lRegistryLocksRecordSet = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\User Record Locks", True)

        If lRegistryLocksRecordSet Is Nothing Then Exit Sub

        lstrSubKeysetNames = lRegistryLocksRecordSet.GetValueNames

        For lintCount = LBound(lstrSubKeysetNames) To UBound(lstrSubKeysetNames)

            'get the value name - this points to the value INSIDE the subkey
            'get the lock table
            lstrSubkeyAndValue = lstrSubKeysetNames(lintCount)

            ' Same split as for record locks: "Accounts\7" gives the table "Accounts" and the id
            ' "7".
            lstrSubKeyTable = Trim(Left(lstrSubkeyAndValue, (InStr(1, lstrSubkeyAndValue, "\") - 1)))

            lstrSubKeyId = Trim(Right(lstrSubkeyAndValue, Len(lstrSubkeyAndValue) - (InStr(1, lstrSubkeyAndValue, "\"))))

            'set an object to equal the object type
            Select Case lstrSubKeyTable
                Case "Accounts" : objRecord = New Account
                Case "Loans" : objRecord = New Loan
            End Select

            'open the record
            'unlock the record
            'save it and unlock it
            objRecord.UnLockRecord(Val(lstrSubKeyId))

            'remove the subkey lock auto relocks when the record is opened
            'decreased member ids saved with larger index
            'so will not reset ids properly if remvoes from top down !!
            ReleaseUserRecordLockFromRegistry(lstrSubKeyTable, lstrSubKeyId)

        Next

    End Sub
    ''' <summary>
    ''' True only when user locks existed and were released; a missing or empty key returns False.
    ''' </summary>
    Public Function CheckAndReleaseOpenUserRecordLocks() As Boolean

        'GET KEY
        Dim lRegistryLocksRecordSet As Microsoft.Win32.RegistryKey

        'got to account for none or subkeys not being present !!
        lRegistryLocksRecordSet = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\User Record Locks", True)

        If lRegistryLocksRecordSet Is Nothing Then Exit Function

        If lRegistryLocksRecordSet.ValueCount > 0 Then

            ReleaseAllUserRecordLocksFromRegistry()
            Return True

        End If

    End Function
    ''' <summary>
    ''' Same DeleteSubKey rules: it throws when the key is absent or still has child subkeys.
    ''' </summary>
    Public Sub DeleteAllUserRecordLocksFromRegistry()

        'remove the record locks key from the registry
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\User Record Locks")

    End Sub

#End Region

#End Region


End Module
