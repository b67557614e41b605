''' <summary>
''' Encrypts and decrypts strings with RC4 keys derived from an MD5 hash of a password, using the
''' platform CryptoAPI provider and a named key container, and can report the provider and container
''' names. Encrypt tries password variants by appending a counter until the ciphertext has no
''' carriage return, line feed, null or tab. It then puts an 8-character encoding of that counter in
''' front of the ciphertext. Decrypt reads those 8 characters back to rebuild the same password
''' before decrypting. Failing API steps write their message to a shared last-error field instead of
''' raising; the one exception is Encrypt when no counter works.
''' </summary>
Friend Class CryptoAPI

#Region " Constant Declarations "
    Private Const SERVICE_PROVIDER As String = "Microsoft Base Cryptographic Provider v1.0"
    Private Const KEY_CONTAINER As String = "MIROVAN Components"

    Private Const PROV_RSA_FULL = 1
    Private Const PP_NAME = 4
    Private Const PP_CONTAINER = 6
    Private Const CRYPT_NEWKEYSET = 8

    Private Const ALG_CLASS_DATA_ENCRYPT = 24576
    Private Const ALG_CLASS_HASH = 32768

    Private Const ALG_TYPE_ANY = 0
    Private Const ALG_TYPE_STREAM = 2048

    Private Const ALG_SID_RC4 = 1
    Private Const ALG_SID_MD5 = 3

    ''' <summary>
    ''' Algorithm ids are class plus type plus sub-id from the constants above: MD5 is 32768 + 0 + 3
    ''' = 32771 and RC4 is 24576 + 2048 + 1 = 26625.
    ''' </summary>
    Private Const CALG_MD5 = 32771
    Private Const CALG_RC4 = 26625

    Private Const ENCRYPT_ALGORITHM = CALG_RC4

    ''' <summary>
    ''' Per-position character offsets used only by EncryptNumber and DecryptNumber; both must use
    ''' the same value, or stored counters decode to the wrong key.
    ''' </summary>
    Private Const NUMBER_ENCRYPT_PASSWORD As String = "´o¸sçPQ]"
#End Region

#Region " Local Variables "
    ''' <summary>
    ''' Only ErrorHandler writes this, so it keeps the most recent failure message even after later
    ''' calls succeed.
    ''' </summary>
    Private mstrLastError As String
#End Region

#Region " API Method Declarations "

    Private Declare Function CryptGetProvParam Lib "advapi32.dll" (ByVal hProv As Integer, ByVal dwParam As Integer, ByRef pbData As Byte, ByRef pdwDataLen As Integer, ByVal dwFlags As Integer) As Integer



#End Region

#Region " Public Properties "
    Public ReadOnly Property LastError() As String
        Get
            LastError = mstrLastError
        End Get
    End Property
#End Region

#Region " Public Methods "
    Public Function Encrypt(ByVal Data As String, ByVal Password As String) As String

        ' Counter 0 is tried first, so a password "abc" is first used as "abc0", then "abc1", and
        ' so on.
        Dim lDice As Integer = 0
        Dim strTempPass As String = Password & lDice
        Dim strTempInfo As String = EncryptDecrypt(Data, strTempPass, True)

        ' RC4 output can contain any character, so a result holding any of these four characters
        ' is discarded and retried with the next counter; stored ciphertext is then free of them.
        While InStr(1, strTempInfo, vbCr) Or _
                InStr(1, strTempInfo, vbLf) Or _
                InStr(1, strTempInfo, vbNullChar) Or _
                InStr(1, strTempInfo, vbTab)

            lDice = lDice + 1
            strTempPass = Password & lDice
            strTempInfo = EncryptDecrypt(Data, strTempPass, True)

            If lDice = 99999999 Then
                Err.Raise(vbObjectError + 999, "EncryptData", "This data cannot be successfully encrypted")
                Encrypt = ""
                Exit Function
            End If
        End While

        ' The result is the 8 encoded counter characters followed by the ciphertext, which RC4 as
        ' a stream cipher leaves the same length as the input.
        Encrypt = EncryptNumber(lDice) & strTempInfo

    End Function

    Public Function Decrypt(ByVal Data As String, ByVal Password As String) As String

        ' The first 8 characters hold the counter written by Encrypt and the text from position 9
        ' on is the ciphertext; the key is rebuilt as Password followed by that counter.
        Dim lDice As Integer = DecryptNumber(Mid(Data, 1, 8))
        Dim strTempPass As String = Password & lDice
        Dim strTempInfo As String = EncryptDecrypt(Mid(Data, 9), strTempPass, False)

        Decrypt = strTempInfo

    End Function

    ''' <summary>
    ''' Opens the same container as EncryptDecrypt and returns a line with the provider name and,
    ''' when available, a second line with the container name; if no context can be acquired it
    ''' returns an empty string with LastError set.
    ''' </summary>
    Public Function GetCSPDetails() As String

        Dim strTemp As String = ""
        Dim lContext As Integer
        Dim lLength As Integer
        Dim abBuff() As Byte
        Dim lR As Integer

        ' Creating the keyset fails when the container already exists, so the second call opens
        ' the existing container with no flags.
        lR = CryptAcquireContext(lContext, KEY_CONTAINER, SERVICE_PROVIDER, PROV_RSA_FULL, CRYPT_NEWKEYSET)

        If lR = 0 Then
            lR = CryptAcquireContext(lContext, KEY_CONTAINER, SERVICE_PROVIDER, PROV_RSA_FULL, 0)
        End If

        If lR = 0 Then
            ErrorHandler("Error during CryptAcquireContext for a new key container." & vbCrLf & _
                "A container with this name probably already exists.")
            Return strTemp
        End If

        ' The buffer is indexed 0 to 1000, so it holds 1001 bytes; lLength goes in as the room
        ' available and comes back as the byte count written, which ByteToStr then uses.
        lLength = 1000
        ReDim abBuff(0 To lLength)
        lR = CryptGetProvParam(lContext, PP_NAME, abBuff(0), lLength, 0)

        If lR Then
            strTemp = "Cryptographic Service Provider name: " & ByteToStr(abBuff, lLength)
        End If

        lLength = 1000
        ReDim abBuff(0 To lLength)

        lR = CryptGetProvParam(lContext, PP_CONTAINER, abBuff(0), lLength, 0)

        If lR Then
            strTemp = strTemp & vbCrLf & "Key Container name: " & ByteToStr(abBuff, lLength)
        End If

        ' The context is released only when acquisition set a nonzero handle.
        If lContext Then lR = CryptReleaseContext(lContext, 0)

        GetCSPDetails = strTemp

    End Function
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Shared worker for both directions: it acquires the container, hashes Password with MD5,
    ''' derives an RC4 key, transforms Data in place, keeps the reported length, then destroys the
    ''' key and hash and releases the context. Only a failure to acquire the context returns early
    ''' with an empty string; later failures just record LastError and the steps continue.
    ''' </summary>
    Private Function EncryptDecrypt(ByVal Data As String, ByVal Password As String, ByVal Encrypt As Boolean) As String

        Dim lContext As Integer
        Dim lHash As Integer
        Dim lKey As Integer
        Dim lR As Integer
        Dim strTemp As String = ""

        Dim strData As String
        Dim lLen As Integer

        lR = CryptAcquireContext(lContext, KEY_CONTAINER, SERVICE_PROVIDER, PROV_RSA_FULL, CRYPT_NEWKEYSET)

        If lR = 0 Then
            lR = CryptAcquireContext(lContext, KEY_CONTAINER, SERVICE_PROVIDER, PROV_RSA_FULL, 0)
            If lR = 0 Then
                ErrorHandler("Error during CryptAcquireContext for a new key container." & vbCrLf & _
                    "A container with this name probably already exists.")
                Return strTemp
            End If
        End If

        lR = CryptCreateHash(lContext, CALG_MD5, 0, 0, lHash)

        If lR = 0 Then
            ErrorHandler("Error during CryptCreateHash!")
        End If

        ' Encrypt and Decrypt rely on this hash giving the same key for the same
        ' password-plus-counter text.
        lR = CryptHashData(lHash, Password, Len(Password), 0)

        If lR = 0 Then
            ErrorHandler("Error during CryptHashData.")
        End If

        lR = CryptDeriveKey(lContext, CALG_RC4, lHash, 0, lKey)

        If lR = 0 Then
            ErrorHandler("Error during CryptDeriveKey!")
        End If

        strData = Data
        lLen = Len(Data)

        If Encrypt Then

            ' Final flag 1 marks this as the whole message; lLen is passed as both the data length
            ' and the buffer size because RC4 output is as long as its input.
            lR = CryptEncrypt(lKey, 0, 1, 0, strData, lLen, lLen)

            If lR = 0 Then
                ErrorHandler("Error during CryptEncrypt.")
            End If

        Else

            lR = CryptDecrypt(lKey, 0, 1, 0, strData, lLen)

            If lR = 0 Then
                ErrorHandler("Error during CryptDecrypt.")
            End If

        End If

        ' After the call lLen holds the length reported by the API, and only that many characters
        ' are kept.
        strTemp = Mid(strData, 1, lLen)
        If lKey Then lR = CryptDestroyKey(lKey)

        ' Free the hash object.
        If lHash Then lR = CryptDestroyHash(lHash)

        ' Release the CSP container.
        If lContext Then lR = CryptReleaseContext(lContext, 0)

        EncryptDecrypt = strTemp

    End Function

    Private Sub ErrorHandler(ByVal ErrorDetails As String)

        mstrLastError = ErrorDetails

    End Sub

    ''' <summary>
    ''' Builds a string one character per byte, starting at the array's lower bound and running for
    ''' lLength bytes; for example, bytes 65, 66, 67 with lLength 3 give "ABC".
    ''' </summary>
    Private Function ByteToStr(ByRef ByteArray() As Byte, ByVal lLength As Integer) As String

        Dim lLoop As Integer
        Dim strTemp As String

        strTemp = ""
        For lLoop = LBound(ByteArray) To LBound(ByteArray) + lLength - 1
            strTemp = strTemp & Chr(ByteArray(lLoop))
        Next lLoop

        ByteToStr = strTemp

    End Function

    Private Function EncryptNumber(ByVal lNumber As Integer) As String

        ': DESCRIPTION Encrypt a unique number (dicey part of unique number) before storing
        ': PARAM lNumber Integer that is to be encrypted
        ': RETURN Encrypted number as string

        Dim strNumber As String
        Dim lLoop As Integer

        EncryptNumber = ""
        ' The counter is zero-padded to 8 digits, so 12 becomes "00000012"; the loop reads only 8
        ' digits, which the 99999999 limit in Encrypt keeps in range.
        strNumber = Format(lNumber, "00000000")

        For lLoop = 1 To 8
            ' Each digit's value is added to the character code at the same position of the offset
            ' string, so for 12 only positions 7 and 8 are shifted, by 1 and 2.
            EncryptNumber = EncryptNumber & Chr(Asc(Mid(NUMBER_ENCRYPT_PASSWORD, lLoop, 1)) + Val(Mid(strNumber, lLoop, 1)))
        Next lLoop

    End Function

    ''' <summary>
    ''' Reverses EncryptNumber: each character's code minus the offset at the same position gives
    ''' one digit, accumulated in base 10, so differences 0,0,0,0,0,0,1,2 give 12.
    ''' </summary>
    Private Function DecryptNumber(ByVal sNumber As String) As Integer

        ': DESCRIPTION Decrypt the encrypted number (dicey part of unique number)
        ': PARAM  sNumber Encrypted number as string
        ': RETURN Decrypted integer

        Dim lEncrypt As Integer
        Dim lLoop As Integer

        ' Empty input exits with the Integer default 0, so Decrypt then uses Password followed by
        ' "0".
        If sNumber = "" Then Exit Function

        For lLoop = 1 To 8
            lEncrypt = lEncrypt * 10
            lEncrypt = lEncrypt + (Asc(Mid(sNumber, lLoop, 1)) - Asc(Mid(NUMBER_ENCRYPT_PASSWORD, lLoop, 1)))
        Next

        Return lEncrypt

    End Function
#End Region

End Class
