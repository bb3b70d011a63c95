' Encrypts and decrypts strings for the rest of the program in two formats. EncryptData returns
' either the newer format or an empty string: HSCompWebTable derives a 256-bit key from a
' passphrase and salt, runs Rijndael in CBC mode, and returns the Base64 ciphertext behind an
' "HSENC2" marker. DecryptData uses that marker to choose between this path and an older one. In
' the older format an 8-character prefix encodes a number, which is appended to the password
' before the Windows CryptoAPI hashes it and derives a stream key. HSCompWebTable keeps its
' built-in passphrase, salt and vector in shared fields, and these stay empty until an instance
' has been constructed.
Option Explicit On

Module CryptoAPI
    Private Const SERVICE_PROVIDER As String = "Microsoft Base Cryptographic Provider v1.0"
    Private Const KEY_CONTAINER As String = "Metallica"
    Private Const PROV_RSA_FULL As Integer = 1
    Private Const PP_NAME As Integer = 4
    Private Const PP_CONTAINER As Integer = 6
    Private Const CRYPT_NEWKEYSET As Integer = &H8
    Private Const ALG_CLASS_DATA_ENCRYPT As Integer = 24576
    Private Const ALG_CLASS_HASH As Integer = 32768
    Private Const ALG_TYPE_ANY As Integer = 0
    Private Const ALG_TYPE_STREAM As Integer = 2048
    Private Const ALG_SID_RC4 As Integer = 1
    Private Const ALG_SID_MD5 As Integer = 3
    ''' <summary>
    ''' CryptoAPI algorithm IDs combine class, type and SID bits: 32768 Or 0 Or 3 gives 32771
    ''' (&amp;H8003, MD5), and 24576 Or 2048 Or 1 gives 26625 (&amp;H6801, RC4).
    ''' </summary>
    Private Const CALG_MD5 As Integer = (ALG_CLASS_HASH Or ALG_TYPE_ANY Or ALG_SID_MD5)
    Private Const CALG_RC4 As Integer = (ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_STREAM Or ALG_SID_RC4)
    Private Const ENCRYPT_ALGORITHM As Integer = CALG_RC4
    ''' <summary>
    ''' Each of its first eight characters is the base that EncryptNumber adds a digit to and
    ''' DecryptNumber subtracts a digit from, so both must see the same value.
    ''' </summary>
    Private Const NUMBER_ENCRYPT_PASSWORD As String = "<NUMKEY>"

    ''' <summary>
    ''' The A alias selects the ANSI entry point, and Declare marshals String arguments as
    ''' single-byte character buffers, which the API can rewrite in place.
    ''' </summary>
    Private Declare Function CryptAcquireContext Lib "advapi32.dll" Alias "CryptAcquireContextA" (ByRef phProv As Integer, ByVal pszContainer As String, ByVal pszProvider As String, ByVal dwProvType As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptGetProvParam Lib "advapi32.dll" (ByVal hProv As Integer, ByVal dwParam As Integer, ByVal pbData() As Byte, ByRef pdwDataLen As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptCreateHash Lib "advapi32.dll" (ByVal hProv As Integer, ByVal Algid As Integer, ByVal hKey As Integer, ByVal dwFlags As Integer, ByRef phHash As Integer) As Integer
    Private Declare Function CryptHashData Lib "advapi32.dll" (ByVal hHash As Integer, ByVal pbData As String, ByVal dwDataLen As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptDeriveKey Lib "advapi32.dll" (ByVal hProv As Integer, ByVal Algid As Integer, ByVal hBaseData As Integer, ByVal dwFlags As Integer, ByRef phKey As Integer) As Integer
    Private Declare Function CryptDestroyHash Lib "advapi32.dll" (ByVal hHash As Integer) As Integer
    Private Declare Function CryptEncrypt Lib "advapi32.dll" (ByVal hKey As Integer, ByVal hHash As Integer, ByVal Final As Integer, ByVal dwFlags As Integer, ByVal pbData As String, ByRef pdwDataLen As Integer, ByVal dwBufLen As Integer) As Integer
    Private Declare Function CryptDestroyKey Lib "advapi32.dll" (ByVal hKey As Integer) As Integer
    Private Declare Function CryptReleaseContext Lib "advapi32.dll" (ByVal hProv As Integer, ByVal dwFlags As Integer) As Integer
    Private Declare Function CryptDecrypt Lib "advapi32.dll" (ByVal hKey As Integer, ByVal hHash As Integer, ByVal Final As Integer, ByVal dwFlags As Integer, ByVal pbData As String, ByRef pdwDataLen As Integer) As Integer

    ''' <summary>
    ''' Chooses the key source by which inputs are filled: if all three are blank it uses the
    ''' built-in passphrase, salt and vector, otherwise the caller's values go to Encrypt, which
    ''' fills a blank salt or vector from the built-in ones; any exception is reported and yields an
    ''' empty string.
    ''' </summary>
    Public Function EncryptData(ByVal data As String, ByVal Password As String, Optional ByVal SaltPhrase As String = "", Optional ByVal InitVector As String = "") As String
        If Password Is Nothing Then Password = ""

        If SaltPhrase.Trim = "" And InitVector.Trim = "" And Password.Trim = "" Then
            Try
                EncryptData = HSCompWebTable.Encrypt_Real(data)
            Catch ex As Exception
                WriteMon("Error", "Exception in E2: " & ex.Message)
                EncryptData = ""
            End Try

        Else
            Try
                ' Encrypt returns an empty string for a blank passphrase, so a blank Password with
                ' a salt or vector given produces no ciphertext.
                EncryptData = HSCompWebTable.Encrypt(data, Password, SaltPhrase, InitVector)
            Catch ex As Exception
                WriteMon("Error", "Exception in E2: " & ex.Message)
                EncryptData = ""
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string for null or empty data and when the legacy path throws.
    ''' </summary>
    Public Function DecryptData(ByVal data As String, ByVal Password As String, Optional ByVal SaltPhrase As String = "", Optional ByVal InitVector As String = "") As String
        Dim Number As Integer
        Dim sPassword As String
        Dim sTemp As String

        If String.IsNullOrEmpty(data) Then Return ""

        If Password Is Nothing Then Password = ""
        If SaltPhrase Is Nothing Then SaltPhrase = ""
        If InitVector Is Nothing Then InitVector = ""


        ' The HSENC2 marker, matched case-insensitively, identifies text made by Encrypt_RealX;
        ' the blank-inputs test mirrors EncryptData, so both directions pick the same key source.
        If data.ToUpper.StartsWith("HSENC2") Then
            If Password.Trim = "" And SaltPhrase.Trim = "" And InitVector.Trim = "" Then
                Return HSCompWebTable.Decrypt_Real(data)
            Else
                Return HSCompWebTable.Decrypt(data, Password, SaltPhrase, InitVector)
            End If
        End If

        ' Text without the marker is read as the legacy format: eight encoded characters carrying
        ' a number, then the CryptoAPI ciphertext.
        sTemp = ""
        sPassword = ""
        Try
            ' The decoded number is appended as text to the password, so Password "abc" with
            ' number 42 derives the key from "abc42".
            Number = DecryptNumber(Mid(data, 1, 8))
            sPassword = Password & Number
            ' Mid from position 9 takes everything after the prefix; Encrypt False makes
            ' EncryptDecrypt run CryptDecrypt.
            sTemp = EncryptDecrypt(Mid(data, 9), sPassword, False)
        Catch ex As Exception
            sTemp = ""
        End Try
        DecryptData = sTemp
    End Function

    ''' <summary>
    ''' Reports the provider name and the key container name of the context this module uses, one
    ''' per line, or an empty string if no context can be acquired.
    ''' </summary>
    Public Function GetCSPDetails() As String
        Dim hProv As Integer
        Dim pdwDataLen As Integer
        GetCSPDetails = ""

        ' CRYPT_NEWKEYSET creates the named container; if that fails, such as when the container
        ' already exists, the second call opens the existing one with no flags.
        If CryptAcquireContext(hProv, KEY_CONTAINER, SERVICE_PROVIDER, PROV_RSA_FULL, CRYPT_NEWKEYSET) = 0 Then
            If CryptAcquireContext(hProv, KEY_CONTAINER, SERVICE_PROVIDER, PROV_RSA_FULL, 0) = 0 Then
                HandleError("Error during CryptAcquireContext for a new key container." & Chr(13) & Chr(10) & "A container with this name probably already exists.")
                Exit Function
            End If
        End If
        pdwDataLen = 1000
        ' An upper bound of 1000 gives 1001 bytes, so the 1000 passed as the length fits;
        ' CryptGetProvParam replaces pdwDataLen with the byte count it wrote, which ByteToStr then
        ' uses.
        Dim pbData(pdwDataLen) As Byte
        If CryptGetProvParam(hProv, PP_NAME, pbData, pdwDataLen, 0) Then
            GetCSPDetails = "Cryptographic Service Provider name: " & ByteToStr(pbData, pdwDataLen)
        End If
        ' The length must be reset because the first query replaced it with the name's length.
        pdwDataLen = 1000
        ReDim pbData(pdwDataLen)
        If CryptGetProvParam(hProv, PP_CONTAINER, pbData, pdwDataLen, 0) Then
            GetCSPDetails &= Chr(13) & Chr(10) & "Key Container name: " & ByteToStr(pbData, pdwDataLen)
        End If
        If hProv <> 0 Then Call CryptReleaseContext(hProv, 0)
    End Function
    ''' <summary>
    ''' Runs the whole CryptoAPI sequence for one string. It acquires the context, hashes the
    ''' password with MD5 and derives an RC4 key from that hash, then transforms the data in place
    ''' and releases the key, hash and context in reverse order. lLen carries the data length in and
    ''' the processed length out.
    ''' </summary>
    Private Function EncryptDecrypt(ByVal data As String, ByVal Password As String, ByVal Encrypt As Boolean) As String
        Dim hProv, hHash, hKey As Integer
        Dim sTemp As String
        Dim lLen As Integer

        sTemp = ""
        EncryptDecrypt = ""

        'get CSP
        If CryptAcquireContext(hProv, KEY_CONTAINER, SERVICE_PROVIDER, PROV_RSA_FULL, CRYPT_NEWKEYSET) = 0 Then
            If CryptAcquireContext(hProv, KEY_CONTAINER, SERVICE_PROVIDER, PROV_RSA_FULL, 0) = 0 Then
                HandleError("Error during CryptAcquireContext for a new key container." & Chr(13) & Chr(10) & "A container with this name probably already exists.")
                Exit Function
            End If
        End If

        'create hash
        If CryptCreateHash(hProv, CALG_MD5, 0, 0, hHash) = 0 Then
            HandleError("Error during CryptCreateHash!")
        End If

        'hash password
        If CryptHashData(hHash, Password, Len(Password), 0) = 0 Then
            HandleError("Error during CryptHashData.")
        End If

        'create key
        If CryptDeriveKey(hProv, ENCRYPT_ALGORITHM, hHash, 0, hKey) = 0 Then
            HandleError("Error during CryptDeriveKey!")
        End If

        'do work
        sTemp = data
        ' RC4 is a stream cipher, so output length equals input length, and the same value serves
        ' as both the data length and the buffer size for CryptEncrypt.
        lLen = Len(data)
        If Encrypt = True Then
            ' Final is 1 because the whole string is processed in a single call.
            If CryptEncrypt(hKey, 0, 1, 0, sTemp, lLen, lLen) = 0 Then
                HandleError("Error during CryptEncrypt.")
            End If
        Else
            If CryptDecrypt(hKey, 0, 1, 0, sTemp, lLen) = 0 Then
                HandleError("Error during CryptDecrypt.")
            End If
        End If
        '
        EncryptDecrypt = Mid(sTemp, 1, lLen)

        'Free resources
        If hKey <> 0 Then Call CryptDestroyKey(hKey)
        If hHash <> 0 Then Call CryptDestroyHash(hHash)
        If hProv <> 0 Then Call CryptReleaseContext(hProv, 0)
    End Function

    ''' <summary>
    ''' Has an empty body, so the messages passed to it are discarded and each caller carries on
    ''' after the call.
    ''' </summary>
    Private Sub HandleError(ByVal Error_Renamed As String)
    End Sub

    ''' <summary>
    ''' Builds a string of lLength characters, one Chr per byte starting at the array's lower bound;
    ''' bytes past lLength are ignored.
    ''' </summary>
    Private Function ByteToStr(ByRef ByteArray() As Byte, ByVal lLength As Integer) As String
        Dim iLoop As Integer
        ByteToStr = ""
        For iLoop = LBound(ByteArray) To LBound(ByteArray) + lLength - 1
            ByteToStr = ByteToStr & Chr(ByteArray(iLoop))
        Next iLoop
    End Function

    ''' <summary>
    ''' Formats the number as eight digits and raises each key character's code by the matching
    ''' digit; 42 becomes 00000042, so only the last two characters change, by 4 and 2.
    ''' </summary>
    Private Function EncryptNumber(ByVal lNumber As Integer) As String
        Dim sNumber, sEncrypted As String
        Dim lLoop As Integer

        sNumber = Format(lNumber, "00000000")
        sEncrypted = ""
        For lLoop = 1 To 8 Step 1
            sEncrypted = sEncrypted & Chr(CInt(Asc(Mid(NUMBER_ENCRYPT_PASSWORD, lLoop, 1)) + Val(Mid(sNumber, lLoop, 1))))
        Next lLoop

        EncryptNumber = sEncrypted
    End Function

    ''' <summary>
    ''' Reverses EncryptNumber: each character's code minus the key character's code gives one
    ''' digit, accumulated as DecryptNumber * 10 + digit, so offsets 0,0,0,0,0,0,4,2 give 42; input
    ''' shorter than eight characters makes Asc throw, which DecryptData catches.
    ''' </summary>
    Private Function DecryptNumber(ByVal sNumber As String) As Integer
        Dim lLoop As Integer
        DecryptNumber = 0
        For lLoop = 1 To 8 Step 1
            DecryptNumber = DecryptNumber * 10 + (Asc(Mid(sNumber, lLoop, 1)) - Asc(Mid(NUMBER_ENCRYPT_PASSWORD, lLoop, 1)))
        Next lLoop
    End Function

End Module

''' <summary>
''' Holds the built-in passphrase, salt and initialization vector in shared fields and performs the
''' Rijndael encryption and decryption that CryptoAPI calls.
''' </summary>
Public Class HSCompWebTable
    ''' <summary>
    ''' Used by Encrypt_Real and Decrypt_Real as passphrase, salt and vector in that order, and set
    ''' only by the constructor.
    ''' </summary>
    Private Shared _UI_Sync_Table As String
    Private Shared _UI_Sync_Row As String
    Private Shared _UI_Sync_Column As String

    ''' <summary>
    ''' Shared, so constructing any one instance enables the shared functions for the whole process;
    ''' until then each public entry point returns an empty string.
    ''' </summary>
    Private Shared _Initialized As Boolean = False
    Public Sub New()
        Dim KeyParts() As String
        KeyParts = _UI_Sync_Array(35319249)
        ' Exactly three parts (upper bound 2) are required; any other count returns without
        ' touching the fields, leaving _Initialized as it was.
        If UBound(KeyParts) <> 2 Then Return
        _UI_Sync_Table = KeyParts(0)
        _UI_Sync_Row = KeyParts(1)
        _UI_Sync_Column = KeyParts(2)
        _Initialized = True
    End Sub

    ''' <summary>
    ''' Friend, so only this assembly can encrypt with the built-in passphrase.
    ''' </summary>
    Friend Shared Function Encrypt_Real(ByVal plainText As String) As String
        If Not _Initialized Then Return ""
        If plainText Is Nothing Then Return ""
        If plainText.Trim = "" Then Return ""
        Return Encrypt_RealX(plainText, _UI_Sync_Table, _UI_Sync_Row, "SHA1", 2, _UI_Sync_Column, 256)
    End Function

    ''' <summary>
    ''' Blank plaintext or passphrase returns an empty string; only the salt and vector fall back to
    ''' the built-in values when blank.
    ''' </summary>
    Public Shared Function Encrypt(ByVal plainText As String, ByVal passPhrase As String, ByVal sa As String, ByVal ir As String) As String
        Dim saltValue As String
        Dim initVector As String
        If Not _Initialized Then Return ""
        If plainText Is Nothing Then Return ""
        If plainText.Trim = "" Then Return ""
        If passPhrase Is Nothing Then Return ""
        If passPhrase.Trim = "" Then Return ""

        saltValue = sa
        initVector = ir
        If saltValue Is Nothing Then saltValue = ""
        If initVector Is Nothing Then initVector = ""

        If saltValue.Trim = "" Then saltValue = _UI_Sync_Row
        If initVector.Trim = "" Then initVector = _UI_Sync_Column

        Return Encrypt_RealX(plainText, passPhrase, saltValue, "SHA1", 2, initVector, 256)
    End Function

    ''' <summary>
    ''' Derives a 32-byte key from passPhrase and the salt with PasswordDeriveBytes, then encrypts
    ''' the UTF-8 bytes of plainText with Rijndael in CBC mode. It returns "HSENC2" followed by the
    ''' Base64 ciphertext. Decrypt_RealX needs the same passphrase, salt, hash name, iteration count
    ''' and vector to reverse it.
    ''' </summary>
    Private Shared Function Encrypt_RealX(ByVal plainText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Int32, ByVal initVector As String, ByVal keySize As Integer) As String
        'See: http://www.codeproject.com/KB/aspnet/aspnet_20_webconfig.aspx
        Try
            'Cleanup for bad vectors, must be 16
            If initVector.Length <> 16 Then
                ' The default 128-bit Rijndael block needs a 16-byte vector: "abc" becomes "abc"
                ' plus thirteen "@" characters, and longer values keep their first 16 characters.
                If initVector.Length < 16 Then initVector = initVector.PadRight(16, "@")
                If initVector.Length > 16 Then initVector = initVector.Substring(0, 16)
            End If


            Dim InitialVectorBytes As Byte()
            InitialVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)

            Dim SaltValueBytes As Byte()
            SaltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)

            Dim PlainTextBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(plainText)

            Dim Password As New System.Security.Cryptography.PasswordDeriveBytes(passPhrase, SaltValueBytes, hashAlgorithm, passwordIterations)

            Dim KeyBytes As Byte()
            ' keySize 256 divided by 8 requests 32 bytes, which selects a 256-bit key.
            KeyBytes = Password.GetBytes(CInt(keySize / 8))

            Dim SymmetricKey As New System.Security.Cryptography.RijndaelManaged
            SymmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC

            Dim Encryptor As System.Security.Cryptography.ICryptoTransform
            Encryptor = SymmetricKey.CreateEncryptor(KeyBytes, InitialVectorBytes)

            Dim MemoryStream As New System.IO.MemoryStream
            Dim CryptoStream As New System.Security.Cryptography.CryptoStream( _
                    MemoryStream, Encryptor, System.Security.Cryptography.CryptoStreamMode.Write)

            CryptoStream.Write(PlainTextBytes, 0, PlainTextBytes.Length)
            ' FlushFinalBlock writes the padded last block; without it the ciphertext is
            ' incomplete and cannot be decrypted.
            CryptoStream.FlushFinalBlock()

            Dim CipherTextBytes As Byte()
            CipherTextBytes = MemoryStream.ToArray()

            MemoryStream.Close()
            CryptoStream.Close()

            Dim CipherText As String
            CipherText = Convert.ToBase64String(CipherTextBytes)
            ' The prefix is what DecryptData checks to route text back to this class.
            Encrypt_RealX = "HSENC2" & CipherText

        Catch ex As Exception
            ' Reports the exception message through WriteMon; the caller sees only an empty
            ' string.
            WriteMon("Error", "In Encrypt_RealX:" & ex.Message)
            Encrypt_RealX = ""
        End Try
    End Function

    ''' <summary>
    ''' Decrypts with the same built-in passphrase, salt and vector that Encrypt_Real uses.
    ''' </summary>
    Friend Shared Function Decrypt_Real(ByVal cipherText As String) As String
        If Not _Initialized Then Return ""
        If cipherText Is Nothing Then Return ""
        If cipherText.Trim = "" Then Return ""
        Return Decrypt_RealX(cipherText, _UI_Sync_Table, _UI_Sync_Row, "SHA1", 2, _UI_Sync_Column, 256)
    End Function

    ''' <summary>
    ''' Applies the same input rules as Encrypt, so text encrypted with given inputs decrypts with
    ''' the same ones.
    ''' </summary>
    Public Overloads Shared Function Decrypt(ByVal cipherText As String, ByVal passPhrase As String, ByVal sa As String, ByVal ir As String) As String
        Dim saltValue As String
        Dim initVector As String
        If Not _Initialized Then Return ""
        If cipherText Is Nothing Then Return ""
        If cipherText.Trim = "" Then Return ""
        If passPhrase Is Nothing Then Return ""
        If passPhrase.Trim = "" Then Return ""

        saltValue = sa
        initVector = ir
        If saltValue Is Nothing Then saltValue = ""
        If initVector Is Nothing Then initVector = ""

        If saltValue.Trim = "" Then saltValue = _UI_Sync_Row
        If initVector.Trim = "" Then initVector = _UI_Sync_Column

        Return Decrypt_RealX(cipherText, passPhrase, saltValue, "SHA1", 2, initVector, 256)
    End Function

    Private Shared Function Decrypt_RealX(ByVal cipherText As String, ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As String
        Try
            ' A passphrase equal to CRYPTO_PW is replaced by the built-in passphrase before the
            ' key is derived.
            If passPhrase = CRYPTO_PW Then passPhrase = _UI_Sync_Table
            If cipherText.ToUpper.StartsWith("HSENC2") Then
                ' Removes the six-character marker; text without it is decoded as bare Base64.
                cipherText = cipherText.Substring(6)
            End If
            'Cleanup for incorrect iv size, should never happen, but in case
            If initVector.Length <> 16 Then
                ' Must match the padding and trimming in Encrypt_RealX so both sides use the
                ' identical 16 bytes.
                If initVector.Length < 16 Then initVector = initVector.PadRight(16, "@")
                If initVector.Length > 16 Then initVector = initVector.Substring(0, 16)
            End If

            Dim InitialVectorBytes As Byte()
            InitialVectorBytes = System.Text.Encoding.ASCII.GetBytes(initVector)

            Dim SaltValueBytes As Byte()
            SaltValueBytes = System.Text.Encoding.ASCII.GetBytes(saltValue)

            Dim CipherTextBytes As Byte()
            ' Malformed Base64 throws here, and the Catch turns that into an empty string.
            CipherTextBytes = System.Convert.FromBase64String(cipherText)

            Dim Password As New System.Security.Cryptography.PasswordDeriveBytes(passPhrase, SaltValueBytes, hashAlgorithm, passwordIterations)

            Dim KeyBytes As Byte()
            KeyBytes = Password.GetBytes(CInt(keySize / 8))

            Dim SymmetricKey As New System.Security.Cryptography.RijndaelManaged
            SymmetricKey.Mode = System.Security.Cryptography.CipherMode.CBC

            Dim Decryptor As System.Security.Cryptography.ICryptoTransform
            Decryptor = SymmetricKey.CreateDecryptor(KeyBytes, InitialVectorBytes)

            Dim MemoryStream As New System.IO.MemoryStream(CipherTextBytes)
            Dim CryptoStream As New System.Security.Cryptography.CryptoStream( _
                    MemoryStream, Decryptor, System.Security.Cryptography.CryptoStreamMode.Read)

            Dim PlainTextBytes As Byte()
            ' ReDim with upper bound Length allocates Length + 1 bytes; with CBC padding the
            ' plaintext is never longer than the ciphertext.
            ReDim PlainTextBytes(CipherTextBytes.Length)

            Dim DecryptedByteCount As Integer
            ' Read returns the count of bytes written after padding removal, and only that many
            ' are decoded; a wrong key or vector usually fails the padding check and lands in the
            ' Catch.
            DecryptedByteCount = CryptoStream.Read(PlainTextBytes, 0, PlainTextBytes.Length)

            MemoryStream.Close()
            CryptoStream.Close()

            Dim PlainText As String
            PlainText = System.Text.Encoding.UTF8.GetString(PlainTextBytes, 0, DecryptedByteCount)

            Decrypt_RealX = PlainText
        Catch ex As Exception
            WriteMon("Error", "In Decrypt_RealX:" & ex.Message)
            Decrypt_RealX = ""
        End Try
    End Function
End Class
