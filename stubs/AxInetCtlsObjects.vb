' STAND-IN for AxInetCtlsObjects (the Internet Transfer ActiveX control, COM, not to be had here).
' It is the licence server's only client, and this stand-in always refuses: OpenURL reports the
' error state (11) and raises "Unable to connect to remote host", whatever the URL.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Namespace AxInetCtlsObjects

    Public Class DInetEvents_StateChangedEvent
        Public state As Short

        Public Sub New(ByVal state As Short)
            Me.state = state
        End Sub
    End Class

    Public Delegate Sub DInetEvents_StateChangedEventHandler(ByVal sender As Object, ByVal e As DInetEvents_StateChangedEvent)

    Public Class AxInet
        Inherits Control
        Implements System.ComponentModel.ISupportInitialize

        Private Const icError As Short = 11
        Private Const icConnectFailed As Integer = 35754

        Public URL As String = ""
        Public OcxState As AxHost.State
        Public ResponseCode As Integer
        Public ResponseInfo As String = ""

        Public Event StateChanged As DInetEvents_StateChangedEventHandler

        Public Function OpenURL(Optional ByVal URL As Object = Nothing, Optional ByVal DataType As Object = Nothing) As Object
            If URL IsNot Nothing Then Me.URL = CStr(URL)
            ResponseCode = icConnectFailed
            ResponseInfo = "Unable to connect to remote host"
            RaiseEvent StateChanged(Me, New DInetEvents_StateChangedEvent(icError))
            Err.Raise(icConnectFailed, "Inet", ResponseInfo)
            Return Nothing
        End Function

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
