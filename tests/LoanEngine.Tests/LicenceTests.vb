Option Strict Off

''' <summary>
''' The licence check behind every data object, each case a later start of the program (a first
''' start is in StartTests) answered through the licence dialog's own buttons.
''' </summary>
Public Class LicenceTests
    Private Const cstEvaluationKey As String = "Software\MIROVAN Components\8a04ca07-7ee6-498e-8c44-6d941346072a"

    ''' <summary>Starts again, presses Buttons on the licence dialog and creates a Loan; gives the error, or "".</summary>
    Private Function StartWith(ByVal Buttons As String) As String
        Dim strError As String = ""
        TestEnvironment.LicenseButtons = Buttons
        Try
            TestEnvironment.Run(Sub()
                                    TestEnvironment.NewStart()
                                    TestEnvironment.NewDatabase()
                                    Try
                                        Dim objLoan As New Loan
                                    Catch ex As Exception
                                        strError = ex.Message
                                    End Try
                                End Sub)
        Finally
            TestEnvironment.LicenseButtons = "cmdTryIt"
        End Try
        ' Leaves the check passed, as the other tests expect it, and this start's messages.
        Dim lstMessages As New List(Of String)(TestEnvironment.Messages)
        If Buttons <> "cmdTryIt" Then StartWith("cmdTryIt")
        TestEnvironment.Messages.Clear()
        TestEnvironment.Messages.AddRange(lstMessages)
        Return strError
    End Function

    <Fact>
    Public Sub CancelOrClosingTheDialogRefuses()
        StartWith("cmdTryIt")
        Assert.Contains("Cannot Validate License Information", StartWith("cmdCancel"))
        Assert.Contains("Cannot Validate License Information", StartWith("Close"))
        Assert.Equal("", StartWith("cmdTryIt"))
    End Sub

    <Fact>
    Public Sub BuyActivateAndReinstallAreAnsweredUnpaidAndRefused()
        TestEnvironment.Typed = "LOANENG-0000"
        For Each strButton As String In New String() {"cmdOK", "cmdActivate", "cmdReInstall"}
            Assert.Contains("Cannot Validate License Information", StartWith(strButton))
            If strButton = "cmdActivate" Then Assert.Contains(TestEnvironment.Messages, Function(m) m.StartsWith("Product activation for Loan Engine for VB.NET failed"))
        Next
    End Sub

    <Fact>
    Public Sub HelpShowsItsTextAndLeavesTheDialogOpen()
        Assert.Equal("", StartWith("cmdHelp,cmdTryIt"))
        Assert.Contains(TestEnvironment.Messages, Function(m) m.StartsWith("To purchase Loan Engine for VB.NET click the 'Buy It' button"))
    End Sub

    ''' <summary>
    ''' Sets the stored first-use date 29 days back, as the library writes it, then starts again:
    ''' the dialog says the evaluation expired, Try It is disabled, and the check refuses. The
    ''' first-use date and the expired flag are then put back, so the other tests go on evaluating.
    ''' </summary>
    <Fact>
    Public Sub EvaluationIsRefusedAfterTwentyEightDays()
        StartWith("cmdTryIt")
        Dim strError As String = ""
        Try
            StoreEvaluation("cstRegEnFirstUseDate", CStr(Today.AddDays(-29)))
            strError = StartWith("cmdTryIt,cmdCancel")
        Finally
            StoreEvaluation("cstRegEnFirstUseDate", CStr(Today))
            StoreEvaluation("cstRegEnEvaluationExpired", "FALSE")
            StartWith("cmdTryIt")
        End Try
        Assert.Contains("Cannot Validate License Information", strError)
    End Sub

    ''' <summary>Writes one evaluation value as the library's Set functions write it.</summary>
    Private Shared Sub StoreEvaluation(ByVal ConstantName As String, ByVal Value As String)
        TestEnvironment.Run(Sub()
                                Dim crypto As New CryptoAPI
                                Dim strName As String = GetType(CryptoAPI).Assembly.GetType("LoanEngineNET.ActiveXLicensing").GetField(ConstantName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
                                Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(cstEvaluationKey, True)
                                    key.SetValue(crypto.Encrypt(strName, "ENCRYPTION-KEY-PLACEHOLDER"), crypto.Encrypt(Value, "ENCRYPTION-KEY-PLACEHOLDER"))
                                End Using
                            End Sub)
    End Sub
End Class
