''' <summary>
''' Splits file names and paths by scanning from the end for the last dot or directory separator,
''' and trims trailing backslashes from directory strings; the methods are independent and keep no
''' state.
''' </summary>
Friend Class File

    ''' <summary>
    ''' Returns the text before the last dot, so "loan.backup.dat" gives "loan.backup"; a name with
    ''' no dot comes back whole, and ".ini" gives "".
    ''' </summary>
    Public Function StripExtension( _
            ByRef strFileName As String) As String

        ' A Short index limits names to 32767 characters; longer input overflows the loop counter.
        Dim i As Short
        Dim strTemp As String = ""

        If InStr(strFileName, ".") = 0 Then
            strTemp = strFileName
        Else
            For i = Len(strFileName) To 1 Step -1
                If Mid(strFileName, i, 1) = "." Then
                    strTemp = Left(strFileName, i - 1)
                    Exit For
                End If
            Next
        End If

        StripExtension = strTemp

    End Function

    ''' <summary>
    ''' Returns the text after the last dot, so "loan.backup.dat" gives "dat"; a name with no dot is
    ''' returned whole rather than as an empty extension, and a trailing dot gives "".
    ''' </summary>
    Public Function GetExtension( _
            ByRef strFileName As String) As String

        Dim i As Short
        Dim strTemp As String = ""

        If InStr(strFileName, ".") = 0 Then
            strTemp = strFileName
        Else
            For i = Len(strFileName) To 1 Step -1
                If Mid(strFileName, i, 1) = "." Then
                    strTemp = Right(strFileName, Len(strFileName) - i)
                    Exit For
                End If
            Next
        End If

        GetExtension = strTemp

    End Function

    ''' <summary>
    ''' Trims spaces, then removes every trailing backslash, so " C:\Data\\ " gives "C:\Data" and
    ''' "\" alone becomes "".
    ''' </summary>
    Public Function DirClean( _
        ByVal strDir As String) As String

        On Error Resume Next
        DirClean = Trim(strDir)

        If Len(DirClean) > 0 Then
            While Right(DirClean, 1) = "\"
                DirClean = Left(DirClean, Len(DirClean) - 1)
            End While
        End If

    End Function

    ''' <summary>
    ''' Returns everything up to and including the last separator, so "C:\Loans\a.dat" gives
    ''' "C:\Loans\"; without a separator, a colon in position 2 yields the drive, such as "C:", and
    ''' anything else yields "".
    ''' </summary>
    Public Function GetPath( _
            ByRef PathName As String) As String

        Dim i As Short
        Dim PathTemp As String = ""

        If InStr(PathName, IO.Path.DirectorySeparatorChar) = 0 Then
            If InStr(PathName, ":") = 2 Then
                PathTemp = Left(PathName, 2)
            Else
                PathTemp = ""
            End If
        Else
            For i = Len(PathName) To 1 Step -1
                If Mid(PathName, i, 1) = IO.Path.DirectorySeparatorChar Then
                    PathTemp = Left(PathName, i)
                    Exit For
                End If
            Next
        End If

        GetPath = PathTemp

    End Function

End Class
