' STAND-IN for the Crypt* functions of advapi32.dll (a Windows DLL) that CryptoAPI.vb declares: the
' same functions, managed, doing the same work as the Base Cryptographic Provider does for them:
' an MD5 hash of the ANSI bytes, a 40-bit RC4 key derived from it (the first five bytes of the
' hash and eleven zero bytes), and RC4 over the data in place. Handles are small numbers.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Namespace Advapi32

    Public Module CryptFunctions
        Private ReadOnly mHashes As New Dictionary(Of Integer, IO.MemoryStream)
        Private ReadOnly mKeys As New Dictionary(Of Integer, Byte())
        Private mNextHandle As Integer = 1
        Private ReadOnly Ansi As Text.Encoding = Text.Encoding.GetEncoding(28591)

        Private Function NewHandle() As Integer
            SyncLock mHashes
                mNextHandle += 1
                Return mNextHandle
            End SyncLock
        End Function

        ''' <summary>
        ''' Succeeds for any container, provider and flags, whereas CryptoAPI can fail, for instance
        ''' when a named container is missing.
        ''' </summary>
        Public Function CryptAcquireContext(ByRef phProv As Integer, ByVal pszContainer As String, ByVal pszProvider As String, ByVal dwProvType As Integer, ByVal dwFlags As Integer) As Integer
            phProv = NewHandle()
            Return 1
        End Function

        Public Function CryptReleaseContext(ByVal hProv As Integer, ByVal dwFlags As Integer) As Integer
            Return 1
        End Function

        ''' <summary>
        ''' Algid is not checked, and every hash is later treated as MD5, whereas CryptoAPI rejects
        ''' unsupported algorithms.
        ''' </summary>
        Public Function CryptCreateHash(ByVal hProv As Integer, ByVal Algid As Integer, ByVal hKey As Integer, ByVal dwFlags As Integer, ByRef phHash As Integer) As Integer
            phHash = NewHandle()
            SyncLock mHashes
                mHashes(phHash) = New IO.MemoryStream
            End SyncLock
            Return 1
        End Function

        Public Function CryptHashData(ByVal hHash As Integer, ByVal pbData As String, ByVal dwDataLen As Integer, ByVal dwFlags As Integer) As Integer
            Dim data As Byte() = Ansi.GetBytes(Left(pbData, dwDataLen))
            SyncLock mHashes
                If Not mHashes.ContainsKey(hHash) Then Return 0
                mHashes(hHash).Write(data, 0, data.Length)
            End SyncLock
            Return 1
        End Function

        Public Function CryptDestroyHash(ByVal hHash As Integer) As Integer
            SyncLock mHashes
                Return If(mHashes.Remove(hHash), 1, 0)
            End SyncLock
        End Function

        ''' <summary>RC4 key of the default 40-bit length: MD5 bytes 0-4, then eleven zero bytes.</summary>
        Public Function CryptDeriveKey(ByVal hProv As Integer, ByVal Algid As Integer, ByVal hBaseData As Integer, ByVal dwFlags As Integer, ByRef phKey As Integer) As Integer
            Dim digest As Byte()
            SyncLock mHashes
                If Not mHashes.ContainsKey(hBaseData) Then Return 0
                ' Algid and the key-length bits of dwFlags are ignored, so the key is always
                ' 40-bit RC4, unlike CryptoAPI.
                Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                    digest = md5.ComputeHash(mHashes(hBaseData).ToArray())
                End Using
                Dim key(15) As Byte
                Array.Copy(digest, key, 5)
                phKey = NewHandle()
                mKeys(phKey) = key
            End SyncLock
            Return 1
        End Function

        Public Function CryptDestroyKey(ByVal hKey As Integer) As Integer
            SyncLock mHashes
                Return If(mKeys.Remove(hKey), 1, 0)
            End SyncLock
        End Function

        ''' <summary>
        ''' Each call restarts the keystream and Final is ignored, whereas CryptoAPI keeps RC4 state
        ''' across calls until Final.
        ''' </summary>
        Public Function CryptEncrypt(ByVal hKey As Integer, ByVal hHash As Integer, ByVal Final As Integer, ByVal dwFlags As Integer, ByRef pbData As String, ByRef pdwDataLen As Integer, ByVal dwBufLen As Integer) As Integer
            Return RC4(hKey, pbData, pdwDataLen)
        End Function

        Public Function CryptDecrypt(ByVal hKey As Integer, ByVal hHash As Integer, ByVal Final As Integer, ByVal dwFlags As Integer, ByRef pbData As String, ByRef pdwDataLen As Integer) As Integer
            Return RC4(hKey, pbData, pdwDataLen)
        End Function

        Private Function RC4(ByVal hKey As Integer, ByRef Data As String, ByVal Length As Integer) As Integer
            Dim key As Byte() = Nothing
            SyncLock mHashes
                If Not mKeys.TryGetValue(hKey, key) Then Return 0
            End SyncLock
            Dim s(255) As Byte
            For i As Integer = 0 To 255 : s(i) = CByte(i) : Next
            Dim j As Integer = 0
            For i As Integer = 0 To 255
                j = (j + s(i) + key(i Mod key.Length)) And 255
                Dim t As Byte = s(i) : s(i) = s(j) : s(j) = t
            Next
            Dim bytes As Byte() = Ansi.GetBytes(Data)
            Dim x As Integer = 0, y As Integer = 0
            For n As Integer = 0 To Math.Min(Length, bytes.Length) - 1
                x = (x + 1) And 255
                y = (y + s(x)) And 255
                Dim t As Byte = s(x) : s(x) = s(y) : s(y) = t
                bytes(n) = bytes(n) Xor s((CInt(s(x)) + s(y)) And 255)
            Next
            Data = Ansi.GetString(bytes)
            Return 1
        End Function
    End Module

End Namespace
