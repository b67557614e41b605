' Shared helpers for GUID creation, zero padding and decimal formatting, user, machine and IP
' lookup, and a check for uninitialised arrays. GetGUID and CreateGUIDWithPrefix both build on
' CreateGUID, and GetAuthenticatedUser falls back to GetUserName. Option Strict Off allows the
' untyped array handling in IsArrayEmpty.
Option Strict Off
Option Explicit On 

Imports Microsoft.VisualBasic
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Net.Dns

Public Module Functions

    Public Function GetGUID() As String
        'WINDOWS-SPECIFIC - use internal sql server Uniqueidentifier if converted to other platforms.
        On Error GoTo EH

        ' Returns an uppercase braced GUID of 38 characters; any error gives the fixed 8-character
        ' "00000000" instead.
        Return CreateGUID(enumForceUpper.Yes, enumGUIDWithBraces.Yes)

EH:
        Return "00000000"

    End Function

    ''' <summary>
    ''' For example, PadLen 8 and ActualLen 3 give "00000"; equal lengths give "", and an ActualLen
    ''' above PadLen returns "" before New String could get a negative count.
    ''' </summary>
    Public Function LeadingZeros(ByRef PadLen As Short, ByRef ActualLen As Short) As String
        'Pad leading zeroes
        'WINDOWS-SPECIFIC

        If ActualLen > PadLen Then
            Return ""
        End If

        Return New String("0"c, PadLen - ActualLen)
    End Function

    Public Function FixDecimalPlace(ByRef dblValue As Double, ByRef intDecPlace As Short, Optional ByRef strDecimalSymbol As String = "") As String
        'Fix no. of decimal places

        Dim strDecPlace As String = ""
        Dim strTmp As String = ""

        ' The symbol is ByRef, so a caller passing a variable gets it changed to "." when empty,
        ' or cut to its first character.
        If strDecimalSymbol = "" Then strDecimalSymbol = "."
        strDecimalSymbol = Left(strDecimalSymbol, 1)

        ' Builds a format mask with intDecPlace zeros, so 2 gives "0.00"; zero or a negative count
        ' gives "0", which rounds to a whole number.
        If intDecPlace > 0 Then
            strDecPlace = "0." & New String("0"c, intDecPlace)
        Else
            strDecPlace = "0"
        End If

        strTmp = VB6.Format(dblValue, strDecPlace)
        ' Only "." in the formatted text is replaced, so 3.14159 at 2 places with symbol ","
        ' becomes "3,14".
        FixDecimalPlace = Replace(strTmp, ".", strDecimalSymbol)

    End Function

    Public Function GetUserName() As String
        'WINDOWS-SPECIFIC - Use appropriate function for other platforms e.g. Windows.Environment.UserName or System.Environment.UserName
        Return My.User.Name
    End Function

    Public Function IsArrayEmpty(ByRef TheArray As Object) As Boolean 'WINDOWS-SPECIFIC?
        'Check if an array variable has not been initialised
        Dim l As Integer

        On Error Resume Next

        ' A VarType above 8192 means the array flag is set; UBound then raises for an array with
        ' no bounds, and that error is what yields True. A non-array skips UBound and returns
        ' False.
        If VarType(TheArray) > 8192 Then l = UBound(CType(TheArray, Array))

        Return CType(IIf(Err.Number <> 0, True, False), Boolean)

    End Function

    Public Function GetAuthenticatedUser() As String
        Dim objIA As New IAuthentication
        Dim strAuthenticatedUser As String = ""

        ' An empty authenticated name falls back to the account name from GetUserName.
        strAuthenticatedUser = objIA.AuthenticatedUser
        If strAuthenticatedUser = "" Then strAuthenticatedUser = GetUserName()
        Return strAuthenticatedUser
    End Function

    Public Function GetIPAddress(ByVal Computer As String) As String
        Dim iphe As System.Net.IPHostEntry

        iphe = GetHostEntry(Computer)

        ' Only the first address returned by DNS is used; a host with no addresses makes
        ' GetValue(0) throw.
        Return iphe.AddressList.GetValue(0).ToString
    End Function

    Public Function GetMachineName() As String
        Return GetHostName()
    End Function

    Public Function CreateGUID(Optional ByVal bForceUpper As enumForceUpper = enumForceUpper.Yes, Optional ByVal bGUIDWithBraces As enumGUIDWithBraces = enumGUIDWithBraces.Yes) As String
        Dim myguid As System.Guid = System.Guid.NewGuid
        Dim strGUID As String

        ' The default Guid text is 36 characters of hex digits and hyphens; braces make it 38, and
        ' UCase only changes the hex letters.
        strGUID = myguid.ToString

        If bGUIDWithBraces = enumGUIDWithBraces.Yes Then
            strGUID = "{" & strGUID & "}"
        End If

        If bForceUpper = enumForceUpper.Yes Then
            Return UCase(strGUID)
        Else
            Return strGUID
        End If
    End Function

    ''' <summary>
    ''' The defaults differ from CreateGUID because braces are off, so prefix "CI" gives "CI" plus
    ''' 36 uppercase characters.
    ''' </summary>
    Public Function CreateGUIDWithPrefix(ByRef sPrefix As String, Optional ByVal bForceUpper As enumForceUpper = enumForceUpper.Yes, Optional ByVal bGUIDWithBraces As enumGUIDWithBraces = enumGUIDWithBraces.No) As String

        'Generate GUID, prefix with identifier e.g. CI,DN and convert to uppercase
        Return sPrefix & CreateGUID(bForceUpper, bGUIDWithBraces)

    End Function

    ''' <summary>True when an AddNew gave a new ID, as the siblings' CBool(AddNew()) does.</summary>
    Public Function IsSuccessful(ByVal lngNewID As Integer) As Boolean
        ' Any nonzero ID, negative ones included, counts as success.
        Return lngNewID <> 0
    End Function

End Module
