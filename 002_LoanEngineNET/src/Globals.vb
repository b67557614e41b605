Option Explicit On
''' <summary>
''' The library's shared state: the open connection every data class works through, how it was
''' made, and the registry names InitVariables sets.
''' </summary>
Module Globals
    Public gdbMain As ADODB.Connection
    Public gstrConnectionString As String
    Public gstrProvider As String
    Public gstrAuthenticatedUser As String
    Public gblnIgnoreSyncErrors As Boolean
    Public gstrRegRootKey As String
    Public gstrRegAppKey As String
    Public gstrRegAppTitle As String
End Module
