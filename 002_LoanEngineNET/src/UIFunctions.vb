' Late-bound helpers for form controls: a progress-bar updater that works on any object exposing
' Visible, Value, Max and Refresh, and a keypress filter that keeps digits, Backspace and chosen
' extra characters. Option Strict Off is what allows the untyped member calls and comparisons.
Option Strict Off
Option Explicit On 

Imports VB = Microsoft.VisualBasic

Module UIFunctions
    Public Sub UpdateProgressBar(ByRef ProgressBar As Object, ByRef Value As Object, ByRef Max As Object, Optional ByRef Refresh As Boolean = False, Optional ByRef UpdateValue As Object = Nothing, Optional ByRef HideAtMax As Boolean = False)
        ' Errors from late-bound members are skipped, so an object lacking one of these members
        ' still gets the others set.
        On Error Resume Next

        If ProgressBar Is Nothing Then Exit Sub

        With ProgressBar
            .Visible = True

            ' Past the limit, the bar is filled to its current Max rather than the Max passed in,
            ' and is hidden if HideAtMax is set.
            If Value > Max Then
                .Value = .Max
                If HideAtMax Then .Visible = False
            Else
                ' Max is assigned before Value, so Value is set against the new limit.
                .Max = Max
                .Value = Value
            End If

            If Refresh Then
                .Refresh()
            End If

            If Not IsNothing(UpdateValue) Then
                ' Value is ByRef, so the caller's counter advances after display; for example,
                ' Value 4 and UpdateValue 1 leave 5 for the next call.
                Value = Value + UpdateValue
            End If
        End With
    End Sub
    ''' <summary>
    ''' Setting KeyAscii to 0 cancels the key; characters listed in strAllowed, such as ".-", pass
    ''' before the digit test.
    ''' </summary>
    Public Sub CheckNumericKeypress(ByRef KeyAscii As Short, Optional ByVal strAllowed As String = "")
        Dim i As Short

        If strAllowed <> "" Then
            For i = 1 To Len(strAllowed)
                If KeyAscii = Asc(Mid(strAllowed, i, 1)) Then
                    Exit Sub
                End If
            Next
        End If

        ' And binds tighter than Or, so a key passes if it is a digit or Backspace (code 8).
        If KeyAscii >= Asc("0") And KeyAscii <= Asc("9") Or KeyAscii = System.Windows.Forms.Keys.Back Then
        Else
            KeyAscii = 0
        End If
    End Sub
End Module
