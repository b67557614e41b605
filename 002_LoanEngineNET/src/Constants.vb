Module Constants

    Public Const DEFAULT_AUTOCLOSE As Int16 = 15

    ''' <summary>
    ''' Button and help-command codes written as hex literals; the s suffix makes each literal a
    ''' Short to match Int16.
    ''' </summary>
    Public Const BTN_Abort As Int16 = &H3s
    Public Const BTN_Retry As Int16 = &H4s
    Public Const BTN_Ignore As Int16 = &H5s
    Public Const HELP_CONTEXT As Int16 = &H1s
    Public Const HELP_QUIT As Int16 = &H2s

    Public Const gcstContactMsg As String = "If this problem persists contact your software supplier."
    ''' <summary>
    ''' VB-style format patterns: day/month/two-digit year, and hours:minutes:seconds, where nn
    ''' means minutes because mm means month.
    ''' </summary>
    Public Const gDateFormat As String = "DD/MM/YY"
    Public Const gTimeFormat As String = "hh:nn:ss"

    Public Const S_OK As Int16 = 0

    ' Copy 2 Files
    Public Const FO_COPY As Int16 = &H2
    ' Delete Files
    Public Const FO_DELETE As Int16 = &H3
    ' Move 2 Files
    Public Const FO_MOVE As Int16 = &H1
    ' Rename Files
    Public Const FO_RENAME As Int16 = &H4
    ' Preserve Undo Information If Possible
    Public Const FOF_ALLOWUNDO As Int16 = &H40
    ' Display No Progress Screen
    Public Const FOF_SILENT As Int16 = &H4
    ' No Confirmation Dialog Box
    Public Const FOF_NOCONFIRMATION As Int16 = &H10
    ' Automatically Rename To Avoid Duplicates
    Public Const FOF_RENAMEONCOLLISION As Int16 = &H8
    ' Don't Prompt User With Confirm Creating Directory
    Public Const FOF_NOCONFIRMMKDIR As Int16 = &H200
    ' Only Rename, Move or Copy Files, Not Directories
    Public Const FOF_FILESONLY As Int16 = &H80

#Region "Const for DummyJoe"

    Public Const JOG_CASH_PRICE As Int16 = 50
    Public Const JOG_CASH_Advance As Int16 = 10
    Public Const JOG_PART_EX_AMOUNT As Int16 = 10
    Public Const JOG_SETTLEMENT As Int16 = 10
    Public Const JOG_RESIDUAL_AMOUNT As Int16 = 10
    Public Const JOG_LOAN_TERM As Int16 = 1
    Public Const JOG_Installment_AMOUNT As Int16 = 5
    Public Const JOG_INTEREST_RATE As Double = 0.0005

#End Region

    Public Const DUMP_DELIMITER As String = ","
    ''' <summary>
    ''' OLE DB provider names as they appear after Provider= in a connection string; the MSDASQL
    ''' text is what IsMSDASQLProvider searches for.
    ''' </summary>
    Public Const JET_PROVIDER As String = "Microsoft.Jet.OLEDB.4.0"
    Public Const JET_PROVIDER_OLEDB As String = "Microsoft.Access.OLEDB.10.0"
    Public Const SQL_PROVIDER As String = "SQLOLEDB"
    Public Const MSDASQL_Provider As String = "MSDASQL"
End Module
