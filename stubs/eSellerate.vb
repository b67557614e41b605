' STAND-IN for the eSellerate billing service (a COM object created late-bound by ProgId
' "eSellerateControl.365"; not to be had here). A plain stand-in that answers unpaid: every
' purchase, reinstall and update check is cancelled (-3), no serial number is valid (0) and no
' activation succeeds (-1). It holds no serial numbers and never reports a sale.
Option Strict Off
Option Explicit On

Namespace eSellerate

    <Runtime.InteropServices.ProgId("eSellerateControl.365")>
    Public Class eSellerateControl
        Private Const Cancelled As Integer = -3
        Private Const NotValid As Integer = -1

        Public Function Purchase(ByVal PublisherID As String, ByVal RefNum As String, ByVal PCertificate As String, ByVal BuyLink As String, ByVal Title As String, ByVal CustomPageText As String, ByVal Flags As Integer, ByVal A As String, ByVal B As String, ByVal C As String, ByVal Activation As String, ByVal D As String) As Integer
            Return Cancelled
        End Function

        Public Function ReInstall(ByVal PublisherID As String, ByVal RefNum As String, ByVal PCertificate As String, ByVal BuyLink As String, ByVal Title As String, ByVal CustomPageText As String, ByVal Flags As Integer, ByVal A As String, ByVal Activation As String) As Integer
            Return Cancelled
        End Function

        Public Function CheckForUpdate(ByVal PublisherID As String, ByVal RefNum As String, ByVal PCertificate As String, ByVal BuyLink As String, ByVal Title As String, ByVal CustomPageText As String, ByVal Flags As Integer, ByVal A As String, ByVal B As String, ByVal C As String, ByVal D As String, ByVal E As String) As Integer
            Return Cancelled
        End Function

        Public Function GetSerialNumberCount() As Integer
            Return 0
        End Function

        Public Function GetSerialNumber(ByVal Index As Integer) As String
            Return ""
        End Function

        Public Function ValidateSerialNumber(ByVal SerialNumber As String, ByVal Name As String, ByVal ExtraData As String, ByVal PublisherKey As String) As Integer
            Return 0
        End Function

        Public Function ValidateActivation(ByVal PublisherID As String, ByVal Activation As String, ByVal SerialNumber As String) As Integer
            Return NotValid
        End Function

        Public Function ActivateSerialNumber(ByVal PublisherID As String, ByVal Activation As String, ByVal SerialNumber As String, ByVal Flags As Integer) As Integer
            Return NotValid
        End Function

        Public Function GetFileLocationCount() As Integer
            Return 0
        End Function

        Public Function GetFileLocation(ByVal Index As Integer) As String
            Return ""
        End Function

        Public Function LaunchUpdate(ByVal Path As String, ByVal Program As String) As Integer
            Return NotValid
        End Function

        Public Function TranslateResultCode(ByVal ResultCode As Integer) As String
            Select Case ResultCode
                Case Cancelled : Return "The purchase was cancelled."
                Case 0 : Return "No valid serial number."
                Case Else : Return "The request was refused."
            End Select
        End Function
    End Class

End Namespace
