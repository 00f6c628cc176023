Option Compare Text

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports DalraBex.Framework.CompilerExtensions.StringExtension
Imports DalraBex.Framework.CompilerExtensions.ObjectExtension


''' <summary>
''' Encrypts and decrypts strings in two schemes, and guesses which scheme and key produced a given
''' string. The DES pair uses the first eight characters of the key and the fixed s_iv, so its
''' output is repeatable. The AES pair derives a 256-bit key from a passphrase with a random salt
''' and IV and stores both in front of the ciphertext. The four encrypt and decrypt functions return
''' Base64 or text, and give String.Empty on invalid Base64 input or on any exception during their
''' cryptographic work. EncryptionMethodAndKeyFromString runs DecryptAES and DecryptFromBase64String
''' with each candidate key and narrows the hits by a ciphertext-to-plaintext length ratio.
''' </summary>
Public Module Crypto
    ' AES: Constants
    Private Const Keysize As Integer = 256
    ''' <summary>
    ''' PBKDF2 iteration count; EncryptAES and DecryptAES must use the same value, or the derived
    ''' keys differ and every decryption fails.
    ''' </summary>
    Private Const DerivationIterations As Integer = 1000

    ''' <summary>
    ''' Fixed 8-byte IV for the DES pair, matching the 64-bit DES block; because it never changes,
    ''' the same text and key always give the same Base64 output.
    ''' </summary>
    Private ReadOnly s_iv As Byte() = New Byte() {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}

    ''' <summary>
    ''' Reverses EncryptToBase64String. Only the first eight characters of the key are used, taken
    ''' as UTF-8 bytes, so a key that yields other than eight bytes makes CreateDecryptor throw and
    ''' the result is String.Empty.
    ''' </summary>
    Public Function DecryptFromBase64String(stringToDecrypt As String, sEncryptionKey As String) As String
        ' Check if stringToDecrypt really is Base64 encoded
        If Not stringToDecrypt.IsValidBase64String Then
            ' Rejecting non-Base64 input here keeps Convert.FromBase64String from being handed
            ' text it cannot parse.
            Return String.Empty
        End If

        Dim inputByteArray As Byte()
        Try
            Using des = New DESCryptoServiceProvider()
                inputByteArray = Convert.FromBase64String(stringToDecrypt)
                Using ms = New MemoryStream()
                    Using cs = New CryptoStream(ms, des.CreateDecryptor(Encoding.UTF8.GetBytes(Left(sEncryptionKey, 8)), s_iv), CryptoStreamMode.Write)
                        cs.Write(inputByteArray, 0, inputByteArray.Length)
                        ' FlushFinalBlock checks and strips the padding; a wrong key usually fails
                        ' there with an exception, though occasionally the check passes and
                        ' garbled bytes come out.
                        cs.FlushFinalBlock()
                    End Using
                    Dim textEncoding As Encoding = Encoding.UTF8
                    ' The CryptoStream has already been disposed, which also closes ms, but
                    ' MemoryStream.ToArray still returns the written bytes after close.
                    Return textEncoding.GetString(ms.ToArray())
                End Using
            End Using
        Catch ex As Exception
            ' Any failure, including a wrong key, gives String.Empty, so callers cannot tell it
            ' apart from an encrypted empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deterministic DES encryption: UTF-8 text, the key truncated to eight characters as in
    ''' DecryptFromBase64String, the fixed IV, and the result in Base64; a key under eight
    ''' characters or a Nothing input ends in the Catch and returns String.Empty.
    ''' </summary>
    Public Function EncryptToBase64String(stringToEncrypt As String, sEncryptionKey As String) As String
        Dim inputByteArray() As Byte
        Try
            Using des = New DESCryptoServiceProvider()
                inputByteArray = Encoding.UTF8.GetBytes(stringToEncrypt)
                ' ms is left outside a Using: disposing cs closes it, and ToArray below still
                ' reads the bytes from the closed stream.
                Dim ms = New MemoryStream()
                Using cs = New CryptoStream(ms, des.CreateEncryptor(Encoding.UTF8.GetBytes(Left(sEncryptionKey, 8)), s_iv), CryptoStreamMode.Write)
                    cs.Write(inputByteArray, 0, inputByteArray.Length)
                    cs.FlushFinalBlock()
                End Using

                Return Convert.ToBase64String(ms.ToArray())
            End Using
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ' AES
    Public Function EncryptAES(plainText As String, passPhrase As String) As String

        ' Under VB string comparison Nothing equals the empty string, so this turns Nothing into
        ' String.Empty and leaves empty input as it is.
        If plainText = Nothing Then
            plainText = String.Empty
        End If

        If passPhrase = Nothing Then
            passPhrase = String.Empty
        End If

        ' A fresh random salt and IV on every call make two encryptions of the same text with the
        ' same passphrase differ; DecryptAES recovers both from the output.
        Dim saltStringBytes As Byte() = Generate256BitsOfRandomEntropy()
        Dim ivStringBytes As Byte() = Generate256BitsOfRandomEntropy()
        Dim plainTextBytes As Byte() = Encoding.UTF8.GetBytes(plainText)
        Try
            Using password = New Rfc2898DeriveBytes(passPhrase, saltStringBytes, DerivationIterations)
                ' Keysize / 8 is the Double 32, converted to Integer, so PBKDF2 yields a 32-byte
                ' key.
                Dim keyBytes As Byte() = password.GetBytes(Convert.ToInt32(Keysize / 8))
                Using symmetricKey = New RijndaelManaged()
                    ' The block size is 256 bits, not the 128 of standard AES, so the 32-byte
                    ' random IV fits; DecryptAES must set the same size.
                    symmetricKey.BlockSize = Keysize
                    symmetricKey.Mode = CipherMode.CBC
                    symmetricKey.Padding = PaddingMode.PKCS7
                    Using encryptor As ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, ivStringBytes)
                        Using memoryStream = New MemoryStream()
                            Using cryptoStream As CryptoStream = New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
                                cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)
                                cryptoStream.FlushFinalBlock()
                                ' Output layout is the salt (32 bytes), then the IV (32), then the
                                ' ciphertext. For example, a 10-character ASCII text pads to one
                                ' 32-byte block, giving 96 bytes and 128 Base64 characters.
                                Dim cipherTextBytes = saltStringBytes
                                cipherTextBytes = cipherTextBytes.Concat(ivStringBytes).ToArray()
                                cipherTextBytes = cipherTextBytes.Concat(memoryStream.ToArray()).ToArray()
                                memoryStream.Close()
                                cryptoStream.Close()
                                Return Convert.ToBase64String(cipherTextBytes)
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reverses EncryptAES: after the Base64 check it splits off the salt and IV, rederives the key
    ''' from the passphrase with the same iterations and decrypts the rest; a wrong passphrase
    ''' usually fails the padding check and returns String.Empty.
    ''' </summary>
    Public Function DecryptAES(cipherText As String, passPhrase As String) As String

        ' Check if cipherText really is Base64 encoded
        If Not cipherText.IsValidBase64String Then
            Return String.Empty
        End If

        Dim cipherTextBytesWithSaltAndIv As Byte() = Convert.FromBase64String(cipherText)
        ' Bytes 0 to 31 are the salt, 32 to 63 the IV and the rest the ciphertext. Input shorter
        ' than 64 bytes leaves a short salt or IV and an empty ciphertext, and a later step then
        ' throws inside the Try.
        Dim saltStringBytes = cipherTextBytesWithSaltAndIv.Take(Convert.ToInt32(Keysize / 8)).ToArray()
        Dim ivStringBytes = cipherTextBytesWithSaltAndIv.Skip(Convert.ToInt32(Keysize / 8)).Take(Convert.ToInt32(Keysize / 8)).ToArray()
        Dim cipherTextBytes As Byte() = cipherTextBytesWithSaltAndIv.Skip(Convert.ToInt32((Keysize / 8) * 2)).Take(Convert.ToInt32(cipherTextBytesWithSaltAndIv.Length - ((Keysize / 8) * 2))).ToArray()
        Try
            Using password = New Rfc2898DeriveBytes(passPhrase, saltStringBytes, DerivationIterations)
                Dim keyBytes As Byte() = password.GetBytes(Convert.ToInt32(Keysize / 8))
                Using symmetricKey = New RijndaelManaged()
                    symmetricKey.BlockSize = Keysize
                    symmetricKey.Mode = CipherMode.CBC
                    symmetricKey.Padding = PaddingMode.PKCS7

                    Using decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, ivStringBytes)
                        Using memoryStream = New MemoryStream(cipherTextBytes)
                            Using cryptoStream As CryptoStream = New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

                                ' Padding only removes bytes, so the plaintext never exceeds the
                                ' ciphertext length and this buffer is large enough.
                                Dim plainTextBytes = New Byte(cipherTextBytes.Length - 1) {}
                                Dim decryptedByteCount As Integer = 0
                                Dim readCount As Integer
                                ' CryptoStream.Read may return fewer bytes than asked, so reading
                                ' repeats until it returns 0 or the buffer is full.
                                Do
                                    readCount = cryptoStream.Read(plainTextBytes, decryptedByteCount, plainTextBytes.Length - decryptedByteCount)
                                    decryptedByteCount += readCount
                                Loop While readCount > 0 AndAlso decryptedByteCount < plainTextBytes.Length
                                memoryStream.Close()
                                cryptoStream.Close()
                                ' Only the bytes actually read are decoded; the unused tail of the
                                ' buffer is ignored.
                                Return Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Called twice per EncryptAES, once for the salt and once for the IV; each call returns a new
    ''' 32-byte array from the system cryptographic random generator.
    ''' </summary>
    Private Function Generate256BitsOfRandomEntropy() As Byte()
        Dim randomBytes = New Byte(31) {}
        ' 32 Bytes will give us 256 bits.
        Using rngCsp = New RNGCryptoServiceProvider()
            ' Fill the array with cryptographically secure random bytes.
            rngCsp.GetBytes(randomBytes)
        End Using
        Return randomBytes
        ' Return the array.
    End Function

    ''' <summary>
    ''' Tries each fixed candidate key with both DecryptAES and DecryptFromBase64String, and keeps
    ''' the keys whose result is non-empty and free of one marker character. One hit under one
    ''' method returns that method and key, and no hit returns None with {""}. Any other mix has its
    ''' AES hits filtered by length ratio, and the result is AES, DES or Unknown with the surviving
    ''' keys.
    ''' </summary>
    Public Function EncryptionMethodAndKeyFromString(ciphertext As String) As Tuple(Of EncryptionMethod, String())
        Dim AESDic As New Dictionary(Of String, String)
        Dim DESDic As New Dictionary(Of String, String)

        'define list of encryption keys for testing
        Dim keyL As New List(Of String)({"<ENCRYPTION_KEY_1>", "<ENCRYPTION_KEY_2>", "<ENCRYPTION_KEY_3>", "<ENCRYPTION_KEY_4>", "<ENCRYPTION_KEY_5>", "<ENCRYPTION_KEY_6>", "<ENCRYPTION_KEY_7>", "<ENCRYPTION_KEY_8>", "<ENCRYPTION_KEY_9>", "<ENCRYPTION_KEY_10>", "<ENCRYPTION_KEY_11>"})
        For Each key In keyL
            Dim decryptedC As String
            Dim decryptedP As String
            Try
                decryptedC = DecryptAES(ciphertext, key)
                decryptedP = DecryptFromBase64String(ciphertext, key)
            Catch ex As FormatException
                ' A FormatException from either call ends the whole search with None, skipping the
                ' remaining keys.
                Return New Tuple(Of EncryptionMethod, String())(EncryptionMethod.None, {""})
            End Try


            ' True when the decrypted text contains no instance of the first character decoded
            ' from this fixed three-byte UTF-8 sequence; text that contains it is treated as a
            ' failed decryption. The comparison string is rebuilt for every character.
            Dim nullAChar As Boolean = decryptedC.ToCharArray.Where(Function(c) c.Equals(Encoding.GetEncoding("UTF-8").GetString(New Byte() {239, 191, 189}).ToCharArray.First)).Count.Equals(0)
            Dim nullDChar As Boolean = decryptedP.ToCharArray.Where(Function(c) c.Equals(Encoding.GetEncoding("UTF-8").GetString(New Byte() {239, 191, 189}).ToCharArray.First)).Count.Equals(0)

            'test for AES: if the returned string is not empty and is not the null character then add key val pair to dictionary
            If Not String.IsNullOrEmpty(decryptedC) AndAlso nullAChar Then
                ' Dictionary.Add throws on a repeated key, so the candidate list must not hold the
                ' same key twice.
                AESDic.Add(key, decryptedC)
            End If

            'test for DES: if the returned string is not empty and is not the null character then add key val pair to dictionary
            If Not String.IsNullOrEmpty(decryptedP) AndAlso nullDChar Then
                DESDic.Add(key, decryptedP)
            End If
        Next key

        'test AES and DES dictionary counts, if there are 1 or more matching AES and DES then result is unknown, else pick either AES or DES
        Dim AEScount As Integer = AESDic.Count
        Dim DEScount As Integer = DESDic.Count

        ' A single working key under a single method is returned directly; every other non-zero
        ' mix goes to the ratio filter below.
        If AEScount + DEScount = 0 Then
            Return New Tuple(Of EncryptionMethod, String())(EncryptionMethod.None, {""})
        ElseIf AEScount = 1 And DEScount = 0 Then
            Return New Tuple(Of EncryptionMethod, String())(EncryptionMethod.AES, {AESDic.First.Key})
        ElseIf AEScount = 0 And DEScount = 1 Then
            Return New Tuple(Of EncryptionMethod, String())(EncryptionMethod.DES, {DESDic.First.Key})
        Else
            'if there are at least 2 instances of the ciphertext key pair that has 2 unique entries then determine whether they are valid AES or valid DES
            For Each testKey In DeepClone(AESDic.Keys).ToList
                Dim ratio As Double = ciphertext.Length / AESDic(testKey).Length 'ratio of ciphertext to plaintext length
                Select Case AESDic(testKey).Length
                    ' Texts of 31 characters or fewer get no check and are always kept.
                    Case Is <= 31
                    Case Is <= 63
                        Select Case AESDic(testKey).Length
                            ' Worked case: 32 characters pad to 64 bytes; adding 64 bytes of salt
                            ' and IV gives 128 bytes, or 172 Base64 characters, and 172 / 32 =
                            ' 5.375. Texts of 33 to 63 characters give the same 172, so their
                            ' bounds are 172 / 48 and 172 / 63; each later band repeats this with
                            ' the next block.
                            Case 32
                                If Not (ratio = 5.375) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Is <= 48
                                If Not (ratio < 5.375 AndAlso ratio >= 3.5833333333333335) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Else
                                If Not (ratio < 3.5833333333333335 AndAlso ratio >= 2.7301587301587302) Then
                                    AESDic.Remove(testKey)
                                End If
                        End Select
                    Case Is <= 95
                        Select Case AESDic(testKey).Length
                            ' 64 characters give 96 + 64 = 160 bytes and 216 Base64 characters, so
                            ' the ratio is 216 / 64 = 3.375; 216 / 80 and 216 / 95 bound the rest
                            ' of the band.
                            Case 64
                                If Not (ratio = 3.375) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Is <= 80
                                If Not (ratio < 3.375 AndAlso ratio >= 2.7) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Else
                                If Not (ratio < 2.7 AndAlso ratio >= 2.2736842105263158) Then
                                    AESDic.Remove(testKey)
                                End If
                        End Select
                    Case Is <= 127
                        Select Case AESDic(testKey).Length
                            Case 96
                                If Not (ratio = 2.6666666666666665) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Is <= 112
                                If Not (ratio < 2.6666666666666665 AndAlso ratio >= 2.2857142857142856) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Else
                                If Not (ratio < 2.2857142857142856 AndAlso ratio >= 2.015748031496063) Then
                                    AESDic.Remove(testKey)
                                End If
                        End Select
                    Case Is <= 159
                        Select Case AESDic(testKey).Length
                            Case 128
                                If Not (ratio = 2.34375) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Is <= 144
                                If Not (ratio < 2.34375 AndAlso ratio >= 2.0833333333333335) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Else
                                If Not (ratio < 2.0833333333333335 AndAlso ratio >= 1.8867924528301887) Then
                                    AESDic.Remove(testKey)
                                End If
                        End Select
                    Case Is <= 191
                        Select Case AESDic(testKey).Length
                            Case 160
                                If Not (ratio = 2.15) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Is <= 176
                                If Not (ratio < 2.15 AndAlso ratio >= 1.9545454545454546) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Else
                                If Not (ratio < 1.9545454545454546 AndAlso ratio >= 1.801047120418848) Then
                                    AESDic.Remove(testKey)
                                End If
                        End Select
                    Case Is <= 223
                        Select Case AESDic(testKey).Length
                            Case 192
                                If Not (ratio = 2) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Is <= 208
                                If Not (ratio < 2 AndAlso ratio >= 1.8461538461538463) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Else
                                If Not (ratio < 1.8461538461538463 AndAlso ratio >= 1.7219730941704037) Then
                                    AESDic.Remove(testKey)
                                End If
                        End Select
                    Case Is <= 255
                        Select Case AESDic(testKey).Length
                            Case 224
                                If Not (ratio = 1.9107142857142858) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Is <= 240
                                If Not (ratio < 1.9107142857142858 AndAlso ratio >= 1.7833333333333334) Then
                                    AESDic.Remove(testKey)
                                End If
                            Case Else
                                If Not (ratio < 1.7833333333333334 AndAlso ratio >= 1.6784313725490196) Then
                                    AESDic.Remove(testKey)
                                End If
                        End Select
                    ' 256 equals Keysize, and only this exact length is checked: 256 characters
                    ' give 352 bytes and 472 Base64 characters, and 472 / 256 = 1.84375. Longer
                    ' texts match no case and are kept.
                    Case Keysize
                        If Not (ratio = 1.84375) Then
                            AESDic.Remove(testKey)
                        End If
                End Select
            Next
            'checking for DES is currently not an option by simply checking the ratio of ciphertext and plaintext length
            For Each v In DESDic.Keys

            Next


            ' Recount after filtering. Hits under both methods, a single surviving key, or none at
            ' all report Unknown with every remaining key; only two or more keys under one method
            ' report that method.
            AEScount = AESDic.Count
            DEScount = DESDic.Count
            If AEScount > 0 AndAlso DEScount > 0 Then
                ' Union drops a key that worked for both methods, so each key appears once.
                Return New Tuple(Of EncryptionMethod, String())(EncryptionMethod.Unknown, AESDic.Keys.ToArray.Union(DESDic.Keys.ToArray).ToArray)
            ElseIf AEScount > 1 Then
                Return New Tuple(Of EncryptionMethod, String())(EncryptionMethod.AES, AESDic.Keys.ToArray)
            ElseIf DEScount > 1 Then
                Return New Tuple(Of EncryptionMethod, String())(EncryptionMethod.DES, DESDic.Keys.ToArray)
            Else
                Return New Tuple(Of EncryptionMethod, String())(EncryptionMethod.Unknown, AESDic.Keys.ToArray.Union(DESDic.Keys.ToArray).ToArray)
            End If
        End If
    End Function

    ''' <summary>
    ''' Unknown is 0, None 1, DES 2 and AES 3; Base64 and AES_Base64 are further names for 2, so
    ''' they cannot be told apart from DES at run time. EncryptionMethodAndKeyFromString returns
    ''' only Unknown, None, DES and AES.
    ''' </summary>
    Public Enum EncryptionMethod
        Unknown
        None
        DES
        AES
        ''' <summary>
        ''' DES text in Base64 (EncryptToBase64String/DecryptFromBase64String): the same as DES.
        ''' </summary>
        Base64 = DES
        ''' <summary>
        ''' Text of EncryptToBase64String/DecryptFromBase64String, as Partners reads and writes it: the same as Base64.
        ''' </summary>
        AES_Base64 = Base64
        ''' <summary>
        ''' AES text carried as its UTF-8 bytes.
        ''' </summary>
        AES_Byte = 4
    End Enum

End Module
