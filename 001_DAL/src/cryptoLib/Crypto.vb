Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

Namespace cryptoLib
Public Class Crypto
    Implements IDisposable

    Public Function HashStringToBase64String( _
            ByVal value As String) As String

        Return HashStringToBase64String(value, Nothing)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified String value and returns the hash as a Base64 string.
    ''' </summary>
    ''' <param name="value">A String to hash.</param>
    ''' <param name="provider">The HashAlgorithm to use for creating the hash value.  (MD5CryptoServiceProvider, SHA512Managed, ...)</param>
    ''' <returns>A hash (in Base64 string format) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashStringToBase64String( _
                    ByVal value As String, _
                    ByVal provider As HashAlgorithm) As String

        If value Is Nothing OrElse value = "" Then
            Throw New ArgumentNullException( _
        "value", "'value' should not be Nothing (null in C#) or String.Empty.")
        End If

        If provider Is Nothing Then
            provider = New SHA512Managed()
        End If

        Dim buffer As Byte()
        buffer = Encoding.ASCII.GetBytes(value)

        buffer = provider.ComputeHash(buffer)
        provider.Clear()

        Return Convert.ToBase64String(buffer)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified String value and returns the hash as an array of bytes.
    ''' </summary>
    ''' <param name="value">A String to hash.</param>
    ''' <returns>A hash (as an array of Bytes) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashStringToByteArray( _
            ByVal value As String) As Byte()

        Return HashStringToByteArray(value, Nothing)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified String value and returns the hash as an array of bytes.
    ''' </summary>
    ''' <param name="value">A String to hash.</param>
    ''' <param name="provider">The HashAlgorithm to use for creating the hash value.  (MD5CryptoServiceProvider, SHA512Managed, ...)</param>
    ''' <returns>A hash (as an array of Bytes) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashStringToByteArray( _
                    ByVal value As String, _
                    ByVal provider As HashAlgorithm) As Byte()

        If value Is Nothing OrElse value = "" Then
            Throw New ArgumentNullException( _
        "value", "'value' should not be Nothing (null in C#) or String.Empty.")
        End If

        If provider Is Nothing Then
            provider = New SHA512Managed()
        End If

        Dim buffer As Byte()
        buffer = Encoding.ASCII.GetBytes(value)

        buffer = provider.ComputeHash(buffer)
        provider.Clear()

        Return buffer

    End Function


    ''' <summary>
    ''' Encrypts the specified String using the Rijndael encryption algorithm, and returns the encrypted data 
    ''' as a Base64 string.
    ''' </summary>
    ''' <param name="value">A String containing the data to encrypt.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <returns>A Base64 string of encrypted data.</returns>
    ''' <remarks></remarks>
    Public Function EncryptStringToBase64String( _
                ByVal value As String, _
                ByVal password As String) As String

        Return EncryptStringToBase64String(value, _
                                           password, _
                                           Nothing)

    End Function

    ''' <summary>
    ''' Encrypts the specified String using the specified algorithm, and returns the encrypted data 
    ''' as a Base64 string.
    ''' </summary>
    ''' <param name="value">A String containing the data to encrypt.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <param name="provider">The SymmetricAlgorithm to use for encryption.  (DESCryptoServiceProvider, RC2CryptoServiceProvider, TripleDESCryptoServiceProvider, RijndaelManaged)</param>
    ''' <returns>A Base64 string of encrypted data.</returns>
    ''' <remarks></remarks>
    Public Function EncryptStringToBase64String( _
                    ByVal value As String, _
                    ByVal password As String, _
                    ByVal provider As SymmetricAlgorithm) As String

        If value Is Nothing OrElse value = "" Then
            Throw New ArgumentNullException( _
                    "value", "'value' should not be Nothing (null in C#) or String.Empty.")
        End If

        If password Is Nothing OrElse password = "" Then
            Throw New ArgumentNullException( _
                    "password", "'password' should not be Nothing (null in C#) or String.Empty.")
        End If

        If provider Is Nothing Then
            provider = New RijndaelManaged()
        End If

        Dim hash(provider.LegalKeySizes(0).MaxSize \ 8 - 1) As Byte
        Dim temp As Byte()

        provider.BlockSize = provider.LegalBlockSizes(0).MaxSize
        temp = HashStringToByteArray(password)
        Array.Copy(temp, _
                    hash, _
                    hash.Length)

        provider.Key = hash
        provider.GenerateIV()

        Dim strReturnValue As String
        strReturnValue = HashStringToBase64String(Convert.ToBase64String(temp) & Convert.ToBase64String(provider.IV)).PadRight(127) + Convert.ToBase64String(provider.IV).PadRight(127)

        If TypeOf provider Is DESCryptoServiceProvider Then
            strReturnValue = strReturnValue & "01"
        ElseIf TypeOf provider Is RC2CryptoServiceProvider Then
            strReturnValue = strReturnValue & "02"
        ElseIf TypeOf provider Is TripleDESCryptoServiceProvider Then
            strReturnValue = strReturnValue & "03"
        ElseIf TypeOf provider Is RijndaelManaged Then
            strReturnValue = strReturnValue & "04"
        End If

        Dim stmInput As MemoryStream
        stmInput = New MemoryStream()
        stmInput.SetLength(0)

        Dim encStream As CryptoStream

        encStream = New CryptoStream(stmInput, provider.CreateEncryptor, CryptoStreamMode.Write)
        encStream.Write(System.Text.Encoding.ASCII.GetBytes(value), 0, System.Text.Encoding.ASCII.GetBytes(value).Length)
        encStream.FlushFinalBlock()

        strReturnValue = strReturnValue + Convert.ToBase64String(stmInput.ToArray)

        stmInput.Close()
        encStream.Clear()
        provider.Clear()

        Return strReturnValue

    End Function

    ''' <summary>
    ''' Decrypts the specified String using the Rijndael encryption algorithm, and returns the decrypted data 
    ''' as a String.
    ''' </summary>
    ''' <param name="value">A Base64 String containing the data to decrypt.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Encryption.</param>
    ''' <returns>A String of decrypted data.</returns>
    ''' <remarks></remarks>
    Public Function DecryptStringFromBase64String( _
                    ByVal value As String, _
                    ByVal password As String) As String


        If value Is Nothing OrElse value = "" Then
            Throw New ArgumentNullException( _
                    "value", "'value' should not be Nothing (null in C#) or String.Empty.")
        End If

        If password Is Nothing OrElse password = "" Then
            Throw New ArgumentNullException( _
                    "password", "'password' should not be Nothing (null in C#) or String.Empty.")
        End If

        Dim provider As SymmetricAlgorithm

        Select Case value.Substring(254, 2)
            Case "01"
                provider = New DESCryptoServiceProvider()
            Case "02"
                provider = New RC2CryptoServiceProvider()
            Case "03"
                provider = New TripleDESCryptoServiceProvider()
            Case "04"
                provider = New RijndaelManaged()
        End Select


        Dim hash(provider.LegalKeySizes(0).MaxSize \ 8 - 1) As Byte
        Dim temp As Byte()

        provider.BlockSize = provider.LegalBlockSizes(0).MaxSize
        temp = HashStringToByteArray(password)
        Array.Copy(temp, _
                    hash, _
                    hash.Length)

        provider.Key = hash
        provider.IV = Convert.FromBase64String(value.Substring(127, 127).Trim)


        If value.Substring(0, 127).Trim <> HashStringToBase64String(Convert.ToBase64String(temp) & Convert.ToBase64String(provider.IV)) Then
            provider.Clear()
            Throw New ArgumentException("The password specified is invalid.")
        End If

        Dim stmOutput As MemoryStream
        stmOutput = New MemoryStream()
        stmOutput.SetLength(0)

        Dim decStream As CryptoStream

        decStream = New CryptoStream(stmOutput, provider.CreateDecryptor, CryptoStreamMode.Write)
        decStream.Write(Convert.FromBase64String(value.Substring(256)), 0, Convert.FromBase64String(value.Substring(256)).Length)
        decStream.FlushFinalBlock()

        Dim strReturnValue As String

        strReturnValue = System.Text.Encoding.ASCII.GetString(stmOutput.ToArray)

        stmOutput.Close()
        decStream.Clear()
        provider.Clear()


        Return strReturnValue

    End Function


    ''' <summary>
    ''' Encrypts the specified file using the Rijndael encryption algorithm, and writes the encrypted data 
    ''' to a new file.
    ''' </summary>
    ''' <param name="inFile">The file to encrypt.</param>
    ''' <param name="outFile">The file to write the encrypted data to.  This file will be created if it does not exist.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <remarks></remarks>
    Public Sub EncryptFile( _
            ByVal inFile As String, _
            ByVal outFile As String, _
            ByVal password As String, _
            ByVal prepareOnline As Boolean)

        EncryptFile(inFile, outFile, password, Nothing, 0, prepareOnline)

    End Sub

    ''' <summary>
    ''' Encrypts the specified file using the specified algorithm, and writes the encrypted data 
    ''' to a new file.
    ''' </summary>
    ''' <param name="inFile">The file to encrypt.</param>
    ''' <param name="outFile">The file to write the encrypted data to.  This file will be created if it does not exist.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <param name="provider">The SymmetricAlgorithm to use for encryption.  (DESCryptoServiceProvider, RC2CryptoServiceProvider, TripleDESCryptoServiceProvider, RijndaelManaged)</param>
    ''' <remarks></remarks>
    Public Sub EncryptFile( _
            ByVal inFile As String, _
            ByVal outFile As String, _
            ByVal password As String, _
            ByVal provider As SymmetricAlgorithm, _
            ByVal prepareOnline As Boolean)

        EncryptFile(inFile, outFile, password, provider, 0, prepareOnline)

    End Sub

    ''' <summary>
    ''' Encrypts the specified file using the specified algorithm, and writes the encrypted data 
    ''' to a new file.
    ''' </summary>
    ''' <param name="inFile">The file to encrypt.</param>
    ''' <param name="outFile">The file to write the encrypted data to.  This file will be created if it does not exist.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <param name="provider">The SymmetricAlgorithm to use for encryption.  (DESCryptoServiceProvider, RC2CryptoServiceProvider, TripleDESCryptoServiceProvider, RijndaelManaged)</param>
    ''' <param name="bufferSize">The buffer size to use when copying the file.  This value is in Kilobytes.</param>
    ''' <remarks></remarks>
    Public Sub EncryptFile( _
            ByVal inFile As String, _
            ByVal outFile As String, _
            ByVal password As String, _
            ByVal provider As SymmetricAlgorithm, _
            ByVal bufferSize As Integer, _
            ByVal prepareOnline As Boolean)

        If bufferSize = 0 Then
            bufferSize = 256
        End If

        If inFile Is Nothing OrElse inFile = "" Then
            Throw New ArgumentNullException( _
                    "inFile", "'inFile' should not be Nothing (null in C#) or String.Empty.")
        End If

        If outFile Is Nothing OrElse outFile = "" Then
            Throw New ArgumentNullException( _
                    "outFile", "'outFile' should not be Nothing (null in C#) or String.Empty.")
        End If

        If password Is Nothing OrElse password = "" Then
            Throw New ArgumentNullException( _
                    "password", "'password' should not be Nothing (null in C#) or String.Empty.")
        End If

        Dim inStream As FileStream
        inStream = New FileStream(inFile, FileMode.Open, FileAccess.Read, FileShare.None, bufferSize * 1024 - 1)

        Dim outStream As FileStream
        Dim encStream As CryptoStream

        Dim progress As Long
        Dim totalLength As Long

        Dim buffer As Byte()
        Dim byteCount As Integer

        Dim eventArgs As CryptoEventArgs

        Dim hash As Byte()
        Dim temp As Byte()

        Dim info As String

        Dim extension As String

        If inFile.Contains(".") = True Then
            extension = inFile.Substring(inFile.LastIndexOf(".") + 1)
        Else
            extension = ""
        End If

        extension = extension.PadRight(10)

        Try
            outStream = New FileStream(outFile, FileMode.OpenOrCreate, FileAccess.Write, FileShare.None, bufferSize * 1024 - 1)
        Catch ex As Exception
            inStream.Close()
            Throw ex
        End Try

        If provider Is Nothing Then
            provider = New RijndaelManaged()
        End If

        ReDim hash(provider.LegalKeySizes(0).MaxSize \ 8 - 1)
        ReDim buffer(bufferSize * 1024 - 1)

        eventArgs = New CryptoEventArgs()
        eventArgs.StartTimeInternal = Now

        provider.BlockSize = provider.LegalBlockSizes(0).MinSize
        temp = HashStringToByteArray(password)
        Array.Copy(temp, _
                    hash, _
                    hash.Length)

        provider.KeySize = provider.LegalKeySizes(0).MaxSize
        provider.Padding = PaddingMode.PKCS7
        provider.Key = hash

        provider.GenerateIV()

        info = HashStringToBase64String(Convert.ToBase64String(temp) & Convert.ToBase64String(provider.IV)).PadRight(122) + Convert.ToBase64String(provider.IV).PadRight(122) + extension

        If TypeOf provider Is DESCryptoServiceProvider Then
            info = info & "01"
        ElseIf TypeOf provider Is RC2CryptoServiceProvider Then
            info = info & "02"
        ElseIf TypeOf provider Is TripleDESCryptoServiceProvider Then
            info = info & "03"
        ElseIf TypeOf provider Is RijndaelManaged Then
            info = info & "06"
        End If

        totalLength = inStream.Length
        eventArgs.BytesTotalInternal = totalLength

        outStream.Write(Encoding.ASCII.GetBytes(info), 0, info.Length)

        encStream = New CryptoStream(outStream, provider.CreateEncryptor(), CryptoStreamMode.Write)

        While progress < totalLength
            byteCount = inStream.Read(buffer, 0, buffer.Length)
            progress += byteCount
            eventArgs.BytesDoneInternal = progress

            encStream.Write(buffer, 0, byteCount)

            eventArgs.EndTimeInternal = Now

            RaiseEvent CryptoProgress(Me, eventArgs)

            If eventArgs.Cancel Then
                Exit While
            End If

        End While

        encStream.FlushFinalBlock()
        encStream.Close()
        encStream.Clear()

        outStream.Close()
        inStream.Close()

        provider.Clear()

        eventArgs.EndTimeInternal = Now
        eventArgs.filePath = outFile

        If prepareOnline = True Then
            Dim fileInfo1 As FileInfo
            fileInfo1 = New FileInfo(inFile)
        End If


        RaiseEvent CryptoCompleted(Me, eventArgs)

        eventArgs.Dispose()

    End Sub

    ''' <summary>
    ''' Decrypts the specified file using the Rijndael encryption algorithm, and writes the decrypted data 
    ''' to a new file.
    ''' </summary>
    ''' <param name="inFile">The file to decrypt.</param>
    ''' <param name="outFile">The file to write the decrypted data to.  This file will be created if it does not exist.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Encryption.</param>
    ''' <remarks></remarks>
    Public Sub DecryptFile( _
            ByVal inFile As String, _
            ByVal outFile As String, _
            ByVal password As String)

        DecryptFile(inFile, outFile, password, 0)

    End Sub

    ''' <summary>
    ''' Decrypts the specified file using the Rijndael encryption algorithm, and writes the decrypted data 
    ''' to a new file.
    ''' </summary>
    ''' <param name="inFile">The file to decrypt.</param>
    ''' <param name="outFile">The file to write the decrypted data to.  This file will be created if it does not exist.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Encryption.</param>
    ''' <param name="bufferSize">The buffer size to use when copying the file.  This value is in Kilobytes.</param>
    ''' <remarks></remarks>
    Public Sub DecryptFile( _
            ByVal inFile As String, _
            ByVal outFile As String, _
            ByVal password As String, _
            ByVal bufferSize As Integer)

        If inFile.EndsWith(".html") Then
            Dim html As String = File.ReadAllText(inFile)
            Dim tmp As String = html.Substring((html.IndexOf("name='msg1' value='") + 19))

            tmp = tmp.Substring(0, tmp.IndexOf("'"))
            Dim fileBytes = Convert.FromBase64String(tmp)
            Dim tmpFile = Path.GetTempPath & "temp.cryx"
            If File.Exists(tmpFile) Then
                File.Delete(tmpFile)
            End If

            File.WriteAllBytes(tmpFile, fileBytes)
            inFile = tmpFile

        End If

        Dim provider As SymmetricAlgorithm

        Dim hash As Byte()
        Dim temp As Byte()

        Dim header(255) As Byte
        Dim progress As Long
        Dim totalLength As Long

        Dim buffer As Byte()
        Dim byteCount As Integer

        Dim headerText As String

        If bufferSize = 0 Then
            bufferSize = 256
        End If

        If inFile Is Nothing OrElse inFile = "" Then
            Throw New ArgumentNullException( _
                    "inFile", "No se ha introducido fichero de entrada.")
        End If

        If outFile Is Nothing OrElse outFile = "" Then
            Throw New ArgumentNullException( _
                    "outFile", "No se ha introducido fichero de salida.")
        End If

        If password Is Nothing OrElse password = "" Then
            Throw New ArgumentNullException( _
                    "password", "No se ha introducido contraseña.")
        End If

        Dim inStream As FileStream
        inStream = New FileStream(inFile, FileMode.Open, FileAccess.Read, FileShare.None, bufferSize * 1024 - 1)

        Dim outStream As FileStream
        Try
            outStream = New FileStream(outFile, FileMode.OpenOrCreate, FileAccess.Write, FileShare.None, bufferSize * 1024 - 1)
        Catch ex As Exception
            inStream.Close()
            Throw ex
        End Try

        Dim decStream As CryptoStream

        ReDim buffer(bufferSize * 1024 - 1)

        Dim eventArgs As CryptoEventArgs

        eventArgs = New CryptoEventArgs()
        eventArgs.StartTimeInternal = Now

        totalLength = inStream.Length
        eventArgs.BytesTotalInternal = totalLength

        progress += inStream.Read(header, 0, header.Length)

        headerText = Encoding.ASCII.GetString(header)

        Select Case headerText.Substring(headerText.Length - 2)
            Case "01"
                provider = New DESCryptoServiceProvider()
            Case "02"
                provider = New RC2CryptoServiceProvider()
            Case "03"
                provider = New TripleDESCryptoServiceProvider()
            Case "04"
                provider = New RijndaelManaged()
                provider.BlockSize = provider.LegalBlockSizes(0).MaxSize
            Case "05"
                provider = New RijndaelManaged()
                provider.BlockSize = provider.LegalBlockSizes(0).MinSize
            Case "06"
                provider = New RijndaelManaged()
                provider.BlockSize = provider.LegalBlockSizes(0).MinSize
        End Select

        ReDim hash(provider.LegalKeySizes(0).MaxSize \ 8 - 1)


        provider.KeySize = provider.LegalKeySizes(0).MaxSize
        temp = HashStringToByteArray(password)
        Array.Copy(temp, _
                hash, _
                hash.Length)

        provider.Padding = PaddingMode.PKCS7
        provider.Key = hash

        Dim storedExtension As String = ""

        Select Case headerText.Substring(headerText.Length - 2)
            Case "06"
                provider.IV = Convert.FromBase64String(headerText.Substring(122, 122).Trim)
                storedExtension = headerText.Substring(244, 10).Trim

                If headerText.Substring(0, 122).Trim <> HashStringToBase64String(Convert.ToBase64String(temp) & Convert.ToBase64String(provider.IV)) Then
                    inStream.Close()
                    outStream.Close()
                    eventArgs.Dispose()
                    provider.Clear()

                    Throw New ArgumentException("Contraseña incorrecta.")
                End If
            Case Else
                provider.IV = Convert.FromBase64String(headerText.Substring(127, 127).Trim)

                If headerText.Substring(0, 127).Trim <> HashStringToBase64String(Convert.ToBase64String(temp) & Convert.ToBase64String(provider.IV)) Then
                    inStream.Close()
                    outStream.Close()
                    eventArgs.Dispose()
                    provider.Clear()

                    Throw New ArgumentException("Contraseña incorrecta.")
                End If

        End Select

        decStream = New CryptoStream(outStream, provider.CreateDecryptor(), CryptoStreamMode.Write)

        While progress < totalLength
            byteCount = inStream.Read(buffer, 0, buffer.Length)
            progress += byteCount
            eventArgs.BytesDoneInternal = progress

            decStream.Write(buffer, 0, byteCount)

            eventArgs.EndTimeInternal = Now
            RaiseEvent CryptoProgress(Me, eventArgs)

            If eventArgs.Cancel Then
                Exit While
            End If

        End While

        decStream.FlushFinalBlock()
        decStream.Close()
        decStream.Clear()

        outStream.Close()
        inStream.Close()

        provider.Clear()
        eventArgs.EndTimeInternal = Now

        eventArgs.filePath = outFile
        Dim pathWithoutExtension As String
        Dim restoredPath As String

        If storedExtension <> "" Then
            If File.Exists(outFile) Then
                pathWithoutExtension = outFile

                If outFile.Substring(outFile.LastIndexOf("\")).Contains(".") Then
                    pathWithoutExtension = outFile.Substring(0, outFile.LastIndexOf("."))
                End If
                restoredPath = pathWithoutExtension & "." & storedExtension
                If File.Exists(restoredPath) Then
                    File.Delete(restoredPath)
                End If
                File.Move(outFile, restoredPath)
                eventArgs.filePath = restoredPath
            End If

        End If

        RaiseEvent CryptoCompleted(Me, eventArgs)

        eventArgs.Dispose()

    End Sub


    ''' <summary>
    ''' Encrypts the specified file using the Rijndael encryption algorithm, and writes the encrypted data 
    ''' to a new Byte array.
    ''' </summary>
    ''' <param name="inFile">The array to encrypt.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <remarks></remarks>
    Public Function EncryptBytes( _
            ByVal inFile() As Byte, _
            ByVal password As String, _
            ByVal provider As SymmetricAlgorithm) As Byte()

        Return EncryptBytes(inFile, password, provider, 0)

    End Function

    ''' <summary>
    ''' Encrypts the specified file using the Rijndael encryption algorithm, and writes the encrypted data 
    ''' to a new Byte array.
    ''' </summary>
    ''' <param name="inFile">The array to encrypt.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <remarks></remarks>
    Public Function EncryptBytes( _
            ByVal inFile() As Byte, _
            ByVal password As String) As Byte()

        Return EncryptBytes(inFile, password, Nothing, 0)

    End Function

    ''' <summary>
    ''' Encrypts the specified file using the Rijndael encryption algorithm, and writes the encrypted data 
    ''' to a new Byte array.
    ''' </summary>
    ''' <param name="inFile">The array to encrypt.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <param name="bufferSize">The buffer size to use when copying the array.  This value is in Kilobytes.</param>
    ''' <remarks></remarks>
    Public Function EncryptBytes( _
            ByVal inFile() As Byte, _
            ByVal password As String, _
            ByVal provider As SymmetricAlgorithm, _
            ByVal bufferSize As Integer) As Byte()

        If bufferSize = 0 Then
            bufferSize = inFile.Length
        End If

        If inFile Is Nothing Then
            Throw New ArgumentNullException( _
                    "inFile", "'inFile' should not be Nothing (null in C#) or String.Empty.")
        End If

        If password Is Nothing OrElse password = "" Then
            Throw New ArgumentNullException( _
                    "password", "'password' should not be Nothing (null in C#) or String.Empty.")
        End If

        Dim inStream As MemoryStream
        inStream = New MemoryStream(inFile)

        Dim outStream As MemoryStream
        Dim encStream As CryptoStream

        Dim progress As Long
        Dim totalLength As Long

        Dim buffer As Byte()
        Dim byteCount As Integer

        Dim hash As Byte()


        Try
            outStream = New MemoryStream()
        Catch ex As Exception
            inStream.Close()
            Throw ex
        End Try

        If provider Is Nothing Then
            provider = New RijndaelManaged()
        End If

        ReDim hash(provider.LegalKeySizes(0).MaxSize \ 8 - 1)
        ReDim buffer(bufferSize - 1)

        provider.BlockSize = provider.LegalBlockSizes(0).MaxSize

        Array.Copy(HashStringToByteArray(password), _
                            hash, _
                            hash.Length)

        provider.Key = hash
        provider.IV = blankIV()

        totalLength = inStream.Length

        encStream = New CryptoStream(outStream, provider.CreateEncryptor(), CryptoStreamMode.Write)

        While progress < totalLength

            byteCount = inStream.Read(buffer, 0, buffer.Length)
            progress += byteCount

            encStream.Write(buffer, 0, byteCount)

        End While

        encStream.FlushFinalBlock()
        encStream.Close()
        encStream.Clear()

        outStream.Close()
        inStream.Close()

        provider.Clear()

        Return outStream.ToArray()

    End Function

    Public Function blankIV() As Byte()


        Dim b(31) As Byte

        Return b

    End Function

    ''' <summary>
    ''' Decrypts the specified file using the Rijndael encryption algorithm, and writes the decrypted data 
    ''' to a new Byte array.
    ''' </summary>
    ''' <param name="inFile">The array to decrypt.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <remarks></remarks>
    Public Function DecryptBytes( _
            ByVal inFile() As Byte, _
            ByVal password As String) As Byte()

        Return DecryptBytes(inFile, password, 0)

    End Function

    ''' <summary>
    ''' Decrypts the specified file using the Rijndael encryption algorithm, and writes the decrypted data 
    ''' to a new Byte array.
    ''' </summary>
    ''' <param name="inFile">The file to decrypt.</param>
    ''' <param name="password">The password to derive the key from.  The password should be the same password used during Decryption.</param>
    ''' <param name="bufferSize">The buffer size to use when copying the file.  This value is in Kilobytes.</param>
    ''' <remarks></remarks>
    Public Function DecryptBytes( _
            ByVal inFile() As Byte, _
            ByVal password As String, _
            ByVal bufferSize As Integer) As Byte()

        Dim provider As SymmetricAlgorithm

        provider = New RijndaelManaged()

        If bufferSize = 0 Then
            bufferSize = inFile.Length
        End If

        If inFile Is Nothing Then
            Throw New ArgumentNullException( _
                    "inFile", "No se ha introducido fichero de entrada.")
        End If

        If password Is Nothing OrElse password = "" Then
            Throw New ArgumentNullException( _
                    "password", "No se ha introducido contraseña.")
        End If

        Dim inStream As MemoryStream
        inStream = New MemoryStream(inFile)

        Dim outStream As MemoryStream
        Dim decStream As CryptoStream

        Dim progress As Long
        Dim totalLength As Long

        Dim buffer As Byte()
        Dim byteCount As Integer

        Dim hash As Byte()

        Try
            outStream = New MemoryStream()
        Catch ex As Exception
            inStream.Close()
            Throw ex
        End Try

        ReDim buffer(bufferSize - 1)

        totalLength = inStream.Length

        ReDim hash(provider.LegalKeySizes(0).MaxSize \ 8 - 1)

        provider.BlockSize = provider.LegalBlockSizes(0).MaxSize
        Array.Copy(HashStringToByteArray(password), _
                            hash, _
                            hash.Length)

        provider.Key = hash

        provider.IV = blankIV()

        decStream = New CryptoStream(outStream, provider.CreateDecryptor(), CryptoStreamMode.Write)

        While progress < totalLength

            byteCount = inStream.Read(buffer, 0, buffer.Length)
            progress += byteCount

            decStream.Write(buffer, 0, byteCount)

        End While

        decStream.FlushFinalBlock()
        decStream.Close()
        decStream.Clear()


        Dim ret1() As Byte = outStream.ToArray()


        outStream.Close()
        inStream.Close()

        provider.Clear()

        Return ret1
    End Function


    ''' <summary>
    ''' Creates a hash of the specified file and returns the hash as a Base64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <returns>A hash (in Base64 string format) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashFileToBase64String(ByVal file As String) As String

        Return HashFileToBase64String(file, Nothing, 0)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified file and returns the hash as a Base64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <param name="provider">The HashAlgorithm to use for creating the hash value.  (MD5CryptoServiceProvider, SHA512Managed, ...)</param>
    ''' <returns>A hash (in Base64 string format) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashFileToBase64String(ByVal file As String, _
                                           ByVal provider As HashAlgorithm) As String

        Return HashFileToBase64String(file, provider, 0)

    End Function

    ''' <summary>
    ''' Creates a hash of the specified file and returns the hash as a Base64 string.
    ''' </summary>
    ''' <param name="file">The file to hash.</param>
    ''' <param name="provider">The HashAlgorithm to use for creating the hash value.  (MD5CryptoServiceProvider, SHA512Managed, ...)</param>
    ''' <param name="bufferSize">The buffer size to use when creating the hash value.  This value is in Kilobytes.</param>
    ''' <returns>A hash (in Base64 string format) of the given data.</returns>
    ''' <remarks></remarks>
    Public Function HashFileToBase64String(ByVal file As String, _
                                           ByVal provider As HashAlgorithm, _
                                           ByVal bufferSize As Integer) As String

        If bufferSize = 0 Then
            bufferSize = 256
        End If

        If file Is Nothing OrElse file = "" Then
            Throw New ArgumentNullException( _
                "file", "'file' should not be Nothing (null in C#) or String.Empty.")
        End If

        Dim inStream As FileStream

        inStream = New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.None, _
                                  bufferSize * 1024 - 1)

        If provider Is Nothing Then
            provider = New SHA512Managed()
        End If

        Dim progress As Long
        Dim totalLength As Long

        Dim buffer1() As Byte = New Byte(bufferSize * 1024 - 1) {}
        Dim buffer2() As Byte = New Byte(bufferSize * 1024 - 1) {}
        Dim byteCount As Integer


        Dim eventArgs As CryptoEventArgs

        eventArgs = New CryptoEventArgs()
        eventArgs.StartTimeInternal = Now

        totalLength = inStream.Length
        eventArgs.BytesTotalInternal = totalLength

        While progress < totalLength
            byteCount = inStream.Read(buffer1, 0, buffer1.Length)
            progress += byteCount
            eventArgs.BytesDoneInternal = progress

            If progress <> totalLength Then
                provider.TransformBlock(buffer1, 0, byteCount, buffer2, 0)
            Else
                provider.TransformFinalBlock(buffer1, 0, byteCount)
            End If

            eventArgs.EndTimeInternal = Now

            RaiseEvent CryptoProgress(Me, eventArgs)

            If eventArgs.Cancel Then
                Exit While
            End If

        End While

        inStream.Close()

        Dim hash As String

        If eventArgs.Cancel = False Then
            hash = Convert.ToBase64String(provider.Hash)
        End If

        provider.Clear()

        eventArgs.EndTimeInternal = Now

        RaiseEvent CryptoCompleted(Me, eventArgs)

        eventArgs.Dispose()

        Return hash

    End Function


    ''' <summary>
    ''' Overwrites the specified file, and optionally deletes the file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <remarks></remarks>
    Public Sub OverwriteFile(ByVal file As String)

        OverwriteFile(file, 0, True)

    End Sub

    ''' <summary>
    ''' Overwrites the specified file, and optionally deletes the file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <param name="bufferSize">The buffer size to use when overwriting the file.  This value is in Kilobytes.</param>
    ''' <remarks></remarks>
    Public Sub OverwriteFile(ByVal file As String, _
                             ByVal bufferSize As Integer)

        OverwriteFile(file, bufferSize, True)

    End Sub

    ''' <summary>
    ''' Overwrites the specified file, and optionally deletes the file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <param name="deleteFile"></param>
    ''' <remarks></remarks>
    Public Sub OverwriteFile(ByVal file As String, _
                             ByVal deleteFile As Boolean)

        OverwriteFile(file, 0, deleteFile)

    End Sub

    ''' <summary>
    ''' Overwrites the specified file, and optionally deletes the file.
    ''' </summary>
    ''' <param name="file">The file to overwrite.</param>
    ''' <param name="bufferSize">The buffer size to use when overwriting the file.  This value is in Kilobytes.</param>
    ''' <param name="deleteFile"></param>
    ''' <remarks></remarks>
    Public Sub OverwriteFile(ByVal file As String, _
                             ByVal bufferSize As Integer, _
                             ByVal deleteFile As Boolean)

        If bufferSize = 0 Then
            bufferSize = 256
        End If

        If file Is Nothing OrElse file = "" Then
            Throw New ArgumentNullException( _
                "file", "'file' should not be Nothing (null in C#) or String.Empty.")
        End If

        Dim secureFiles As Files = Nothing
        Dim outStream As FileStream

        If deleteFile Then
            secureFiles = New Files
            outStream = secureFiles.OpenFileForSecureOverwrite(file)
        Else
            outStream = New FileStream(file, FileMode.Open, FileAccess.Write, FileShare.None, bufferSize)
        End If

        If outStream Is Nothing Then
            Throw New IOException("The file could not be opened for overwriting.")
        End If

        Dim rng As RandomNumberGenerator = RandomNumberGenerator.Create()

        Dim progress As Long
        Dim totalLength As Long

        Dim buffer(bufferSize * 1024 - 1) As Byte

        Dim eventArgs As CryptoEventArgs

        eventArgs = New CryptoEventArgs()
        eventArgs.StartTimeInternal = Now

        totalLength = outStream.Length
        eventArgs.BytesTotalInternal = totalLength

        While progress < totalLength
            If totalLength - progress < buffer.Length Then
                buffer = New Byte(Convert.ToInt32(totalLength - progress - 1)) {}
            End If

            rng.GetBytes(buffer)
            outStream.Write(buffer, 0, buffer.Length)

            progress += buffer.Length
            eventArgs.BytesDoneInternal = progress

            eventArgs.EndTimeInternal = Now

            RaiseEvent CryptoProgress(Me, eventArgs)

            If eventArgs.Cancel Then
                Exit While
            End If

        End While

        outStream.Close()
        If (secureFiles IsNot Nothing) Then
            secureFiles.Dispose()
        End If

        If deleteFile AndAlso Not eventArgs.Cancel Then
            System.IO.File.Delete(file)
        End If

        eventArgs.EndTimeInternal = Now

        RaiseEvent CryptoCompleted(Me, eventArgs)

        eventArgs.Dispose()

    End Sub




#Region "generales"
    Private Function CSSfileImage(ByVal extension As String) As String

        'antes de nada pasar a minusculas
        extension = extension.ToLower

        Select Case extension

            Case ".doc"
                Return "tipoWord2.gif"
            Case ".docx"
                Return "tipoWord2.gif"
            Case ".xls"
                Return "tipoExcel2.gif"
            Case ".xlsx"
                Return "tipoExcel2.gif"
            Case ".ppt"
                Return "tipoppt2.gif"
            Case ".pptx"
                Return "tipoppt2.gif"
            Case ".mdb"
                Return "tipoAccess2.gif"
            Case ".mdbx"
                Return "tipoAccess2.gif"
            Case ".zip"
                Return "tipoZip2.gif"
            Case ".rar"
                Return "tipoZip2.gif"
            Case ".ace"
                Return "tipoZip2.gif"
            Case ".7z"
                Return "tipoZip2.gif"
            Case ".mov"
                Return "tipoMov2.gif"
            Case ".avi"
                Return "tipoMov2.gif"
            Case ".mp4"
                Return "tipoMov2.gif"
            Case ".wmv"
                Return "tipoMov2.gif"
            Case ".rtf"
                Return "tipoRtf2.gif"
            Case ".txt"
                Return "tipoRtf2.gif"
            Case ".pdf"
                Return "tipoPdf2.gif"
            Case ".gif"
                Return "tipoImg2.gif"
            Case ".jpg"
                Return "tipoImg2.gif"
            Case ".png"
                Return "tipoImg2.gif"
            Case ".jpeg"
                Return "tipoImg2.gif"
            Case ".tiff"
                Return "tipoImg2.gif"
            Case ".bmp"
                Return "tipoImg2.gif"
            Case ".psd"
                Return "tipoImg2.gif"

            Case Else
                Return "tipoFile2.gif"
        End Select
    End Function

    Private Function getFileLengthString(ByVal lengthInBytes As Double) As String
        Dim value As Double = lengthInBytes
        Dim scale As Integer = 0

        'valoro si es bytes, tendria que devolver bytes
        'hasta 1024 bytes no entro (1KB)
        While ((value > 1024) And (scale < 4))
            value = value / 1024
            scale += 1
        End While

        Dim unidad As String = "Bytes"

        Select Case scale

            Case 1
                unidad = "KB"
            Case 2
                unidad = "MB"
            Case 3
                unidad = "GB"
            Case 4
                unidad = "TB"

        End Select

        'recortar los decimales
        Dim res = value.ToString

        Try
            If res.Contains(",") Then
                res = res.Remove(res.IndexOf(",") + 3)
            End If
        Catch ex As Exception
            'menos de dos decimales
        End Try
        Dim resultado As String = res & " " & unidad

        Return resultado


    End Function

#End Region

    ''' <summary>
    ''' Creates a new instance of the Crypto class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        MyBase.New()

    End Sub

    ''' <summary>
    ''' Disposes of this Crypto instance.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose

        Me.Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

    ''' <summary>
    ''' Disposes of this Crypto instance.
    ''' </summary>
    ''' <param name="disposing"></param>
    ''' <remarks></remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

    End Sub

    ''' <summary>
    ''' Occurs when the crypto operation has changed.
    ''' </summary>
    ''' <param name="sender">The object that raised the event.</param>
    ''' <param name="e">A CryptoEventArgs object containing information about the event.</param>
    ''' <remarks></remarks>
    Public Event CryptoProgress(ByVal sender As Object, ByVal e As CryptoEventArgs)

    ''' <summary>
    ''' Occurs when the crypto operation is completed.
    ''' </summary>
    ''' <param name="sender">The object that raised the event.</param>
    ''' <param name="e">A CryptoEventArgs object containing information about the event.</param>
    ''' <remarks></remarks>
    Public Event CryptoCompleted(ByVal sender As Object, ByVal e As CryptoEventArgs)

End Class
End Namespace
