Module LicensingConstants

    ''' <summary>
    ''' Registry root under HKLM that GetLicenseSettings combines with gcstProductGUID;
    ''' InitVariables assigns the same text to gstrRegRootKey.
    ''' </summary>
    Public Const gcstApplicationKey As String = "Software\MIROVAN Components"

    Public Const gcstDefaultEvaluationDuration As Double = 28.0#

    Public Const gcstValidatePeriod As Short = 90
    Public Const gcstIgnoreLicenseType As Boolean = True
    Public Const gcstValidateLicenseOnline As Boolean = True

    Public Const gcstProductGUID As String = "8a04ca07-7ee6-498e-8c44-6d941346072a"

End Module
