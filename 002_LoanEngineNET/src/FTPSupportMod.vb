Option Strict Off
Option Explicit On

Module FTPSupportMod


    Public Delegate Function TimeOutCount(ByVal Counter As Integer) As Integer

    ''' <summary>
    ''' Shared tick count: TimeoutProc adds one per call and TimeoutFunc reads it, so a caller can
    ''' reset it and poll it to measure elapsed ticks.
    ''' </summary>
    Public TimeOutCounter As Integer



    Public DownloadPort As String


    Public DownloadProxy As Boolean

    Public DownloadFilePort As Integer

    Public Function TimeoutFunc() As Integer


        Dim TimeoutFunc_Renamed As Integer
        TimeoutFunc_Renamed = TimeOutCounter
        TimeoutFunc = TimeoutFunc_Renamed

    End Function


    ''' <summary>
    ''' The parameters are ignored; each call only increments TimeOutCounter.
    ''' </summary>
    Public Sub TimeoutProc(ByVal hwnd As Integer, ByVal uMsg As Integer, ByVal idEvent As Integer, ByVal dwTime As Integer)

        TimeOutCounter = TimeOutCounter + 1

    End Sub

    ''' <summary>
    ''' Returns the text after the first match of ToRetrieve, up to the next CRLF or the end. It
    ''' returns an empty string when Data is empty or the key is absent. One character after the key
    ''' is dropped: with Data "Content-Length: 512", CRLF, "X: y" (25 characters) and key
    ''' "Content-Length:" (15, at 1), Right keeps 25-1-15 = 9 characters, and cutting at the CRLF
    ''' leaves 512.
    ''' </summary>
    Public Function GETDATAHEAD(ByRef Data As String, ByRef ToRetrieve As String) As String

        Dim GETDATAHEAD_Renamed, holder As String
        Dim i, j, k, m As Integer

        On Error Resume Next

        holder = ""

        If Data = "" Then
            GETDATAHEAD_Renamed = ""
            GETDATAHEAD = GETDATAHEAD_Renamed
            Exit Function
        End If

        If InStr(Data, ToRetrieve) > 0 Then
            i = Len(Data) : j = InStr(Data, ToRetrieve) : m = Len(ToRetrieve)
            holder = Right(Data, i - j - m) : i = Len(holder)
            If InStr(holder, vbCrLf) > 0 Then
                k = InStr(holder, vbCrLf)
                holder = Left(holder, k - 1)
            End If
        End If
        GETDATAHEAD_Renamed = holder
        GETDATAHEAD = GETDATAHEAD_Renamed

    End Function


    ''' <summary>
    ''' Packs or unpacks a name around the .rsm suffix, using the first dot and taking the last
    ''' three characters as the extension: report becomes reportext.rsm, report.pdf becomes
    ''' reportpdf.rsm, and reportpdf.rsm turns back into report.pdf.
    ''' </summary>
    Public Function OutFileName(ByRef File As String) As String

        Dim i As Short
        Dim name, ext, stuff As String
        Dim j As Short

        Dim K As String

        i = InStr(File, ".")

        If i = 0 Then
            OutFileName = File & "ext.rsm"
        ElseIf LCase(Right(File, 3)) = "rsm" Then
            i = InStr(File, ".")
            stuff = Left(File, i - 1)
            ext = Right(stuff, 3)
            j = Len(stuff)
            stuff = Left(stuff, j - 3)

            OutFileName = stuff & "." & ext
        Else
            i = InStr(File, ".")
            name = Left(File, i - 1)
            ext = Right(File, 3)
            OutFileName = name & ext & ".rsm"
        End If

    End Function


    Public Function File_ByteConversion(ByRef NumberOfBytes As Double) As String

        Dim retval As String

        On Error Resume Next

        retval = ""

        ' Later checks overwrite earlier ones: 500 gives 500 Bytes, 1536 gives 1.50 KB, exactly
        ' 1048576 stays 1024.00 KB because MB needs strictly more, and 3145728 gives 3.00 MB.
        If NumberOfBytes < 1024 Then
            retval = NumberOfBytes & " Bytes"
        End If

        If NumberOfBytes >= 1024 Then
            retval = Format(NumberOfBytes / 1024, "0.00") & " KB"
        End If

        If NumberOfBytes > 1024 * 1024 Then
            retval = Format(NumberOfBytes / 1024 / 1024, "###,###,##0.00") & " MB"
        End If

        File_ByteConversion = retval

    End Function


    Public Function FileCheck(ByRef Path As String) As Boolean

        Dim VBResult As Long
        Dim temp_bool As Boolean

        temp_bool = True

        On Error Resume Next

        ' When FileLen raises an error, Err stays set and the result is False; a successful call
        ' gives True.
        VBResult = FileLen(Path)

        If Err.Number Then
            FileCheck = False
        Else
            FileCheck = temp_bool
        End If

    End Function
End Module
