Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Namespace cryptoLib
Partial Public Class Crypto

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
            Dim bta = Convert.FromBase64String(tmp)
            Dim tmpFile = Path.GetTempPath & "temp.cryx"
            If File.Exists(tmpFile) Then
                File.Delete(tmpFile)
            End If

            File.WriteAllBytes(tmpFile, bta)
            inFile = tmpFile

        End If

        Dim provider As SymmetricAlgorithm

        Dim hash As Byte()
        Dim temp As Byte()

        Dim info1(255) As Byte
        Dim progress As Long
        Dim totalLength As Long

        Dim buffer As Byte()
        Dim byteCount As Integer

        Dim cadena As String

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

        progress += inStream.Read(info1, 0, info1.Length)

        cadena = Encoding.ASCII.GetString(info1)

        Select Case cadena.Substring(cadena.Length - 2)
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

        Dim extension1 As String = ""

        Select Case cadena.Substring(cadena.Length - 2)
            Case "06"
                provider.IV = Convert.FromBase64String(cadena.Substring(122, 122).Trim)
                extension1 = cadena.Substring(244, 10).Trim

                If cadena.Substring(0, 122).Trim <> HashStringToBase64String(Convert.ToBase64String(temp) & Convert.ToBase64String(provider.IV)) Then
                    inStream.Close()
                    outStream.Close()
                    eventArgs.Dispose()
                    provider.Clear()

                    Throw New ArgumentException("Contraseña incorrecta.")
                End If
            Case Else
                provider.IV = Convert.FromBase64String(cadena.Substring(127, 127).Trim)

                If cadena.Substring(0, 127).Trim <> HashStringToBase64String(Convert.ToBase64String(temp) & Convert.ToBase64String(provider.IV)) Then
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
        Dim extensionReal As String
        Dim rootDir As String

        If extension1 <> "" Then
            If File.Exists(outFile) Then
                extensionReal = outFile

                If outFile.Substring(outFile.LastIndexOf("\")).Contains(".") Then
                    extensionReal = outFile.Substring(0, outFile.LastIndexOf("."))
                End If
                rootDir = extensionReal & "." & extension1
                If File.Exists(rootDir) Then
                    File.Delete(rootDir)
                End If
                File.Move(outFile, rootDir)
                eventArgs.filePath = rootDir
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

End Class
End Namespace
