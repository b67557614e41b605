Option Explicit On
''' <summary>
''' The library's shared state: the open connection every data class works through, how it was
''' made, and the registry names InitVariables sets. The record-lock keys start with InitVariables'
''' names, so a connection made before the first loan object releases the locks left under them.
''' </summary>
Module Globals
    Public gdbMain As ADODB.Connection
    Public gstrConnectionString As String
    Public gstrProvider As String
    Public gstrAuthenticatedUser As String
    Public gblnIgnoreSyncErrors As Boolean
    Public gstrRegRootKey As String = gcstApplicationKey
    Public gstrRegAppKey As String = "Loan Engine VB.NET"
    Public gstrRegAppTitle As String
End Module
