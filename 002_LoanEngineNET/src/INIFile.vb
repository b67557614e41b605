Option Explicit On
''' <summary>
''' Reads one key of one section of an INI file: set Filename, Section and Key, then read Value
''' ("" when the file, section or key is missing). Creating it touches no file.
''' </summary>
Friend Class INIFile
    Public Filename As String = ""
    Public Section As String = ""
    Public Key As String = ""

    Public ReadOnly Property Value() As String
        Get
            Dim strSection As String = ""
            If Filename = "" OrElse Not System.IO.File.Exists(Filename) Then Return ""
            For Each strLine As String In System.IO.File.ReadAllLines(Filename)
                strLine = Trim(strLine)
                If strLine.StartsWith("[") AndAlso strLine.EndsWith("]") Then
                    strSection = Mid(strLine, 2, Len(strLine) - 2)
                ElseIf InStr(strLine, "=") > 0 AndAlso String.Equals(strSection, Section, StringComparison.OrdinalIgnoreCase) Then
                    If String.Equals(Trim(Left(strLine, InStr(strLine, "=") - 1)), Key, StringComparison.OrdinalIgnoreCase) Then
                        Return Trim(Mid(strLine, InStr(strLine, "=") + 1))
                    End If
                End If
            Next
            Return ""
        End Get
    End Property
End Class
