' Stores, reads and deletes string settings under HKEY_LOCAL_MACHINE, each in a Section subkey
' below the path built from gstrRegRootKey and gstrRegAppKey. Save and Load open the key on each
' call and close it afterwards, so they hold no registry handle between calls.
Imports Microsoft.Win32

Module SettingsMod

    Public Sub SaveSystemSetting(ByRef Section As String, ByRef Name As String, ByRef Value As String)
        Dim rkSection As RegistryKey
        ' The key is opened writable first; CreateSubKey only runs when the section does not exist
        ' yet.
        rkSection = Registry.LocalMachine.OpenSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\" & Section, True)

        If IsNothing(rkSection) Then
            rkSection = Registry.LocalMachine.CreateSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\" & Section, RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If
        rkSection.SetValue(Name, Value)
        rkSection.Close()
    End Sub

    Public Sub DeleteSystemSetting(ByRef Section As String, ByRef subkey As String)
        ' The section key must exist, because OpenSubKey returns Nothing otherwise; a missing
        ' value name is ignored because of the False argument.
        Registry.LocalMachine.OpenSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\" & Section, True).DeleteValue(subkey, False)
    End Sub

    Public Function LoadSystemSetting(ByRef Section As String, ByRef Name As String, Optional ByRef DefaultValue As String = "") As String
        Dim rkSection As RegistryKey
        Dim strSetting As String = ""

        rkSection = Registry.LocalMachine.OpenSubKey(gstrRegRootKey & "\" & gstrRegAppKey & "\" & Section, False)
        If rkSection Is Nothing Then Return DefaultValue
        strSetting = CType(rkSection.GetValue(Name), String)
        rkSection.Close()

        ' A missing value converts to Nothing, which VB compares equal to "", so missing and empty
        ' values both return DefaultValue.
        If strSetting = "" Then
            Return DefaultValue
        Else
            Return strSetting
        End If
    End Function
End Module
