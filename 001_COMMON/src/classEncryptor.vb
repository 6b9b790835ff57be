Imports System.Security.Cryptography
Imports System.IO
Imports System.IO.Compression

Public Class classEncryptor
    ''' <summary>
    ''' Number of bytes to read into memory at a time.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property ChunkSize
        Get
            Return 32768
        End Get
    End Property

    Private Shared Sub LogError(ByVal msg As String)
        File.AppendAllText("encrerror.log", Date.Now.ToString("MM/dd/yyyy HH:mm:ss") & " " & msg & System.Environment.NewLine)
    End Sub

    ''' <summary>
    ''' Return success or failure of encrypting a file. This will read the file in 32k buffers
    ''' to avoid any memory problems with a large file size. First phase is to compress the file and encrypt it with AES
    ''' into a temporary file, which starts with the AES key encrypted with the public key, then the IV used with AES.
    ''' The second phase writes a header, the original file size and a hash of the temporary file, followed by the temporary file.
    ''' 
    ''' Output file will have the following structure:
    ''' {HEADER} - 8 {SIZE} - 4 {MD5HASH} - 16 {ENCRYPTED AES KEY} - 256 {IV} - 32
    ''' </summary>
    ''' <param name="inputFile"></param>
    ''' <param name="outputFile"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Encrypt(ByVal inputFile As String, ByVal outputFile As String, ByVal bw As System.ComponentModel.BackgroundWorker) As Boolean
        ' make sure we have a legitimate calling program otherwise encryption is pointless.
        If My.Application.Info.CompanyName <> "Example Data Office" Then
            LogError("Unauthorized use of Encryption Utility.")
            Return False
        End If

        Dim TempFile As String = "tmpencrfile"
        ' setup AES function
        Dim AES As RijndaelManaged = New RijndaelManaged
        ' A 256-bit block makes the IV 32 bytes, matching the IV field in the layout above.
        AES.BlockSize = 256
        AES.KeySize = 256
        AES.Padding = PaddingMode.ISO10126
        AES.Mode = CipherMode.CBC

        ' Generate the AES Key and IV
        AES.GenerateKey()
        AES.GenerateIV()

        Dim Encryptor As ICryptoTransform = AES.CreateEncryptor()

        ' Encrypt the AES key with the public key so that we can store it in the encrypted file.
        Dim RSA As RSACryptoServiceProvider = New RSACryptoServiceProvider()
        RSA.FromXmlString(My.Settings("PublicKey"))
        ' The length of EncryptedAES equals the modulus size of the configured RSA public key.
        Dim EncryptedAES As Byte() = RSA.Encrypt(AES.Key, False)

        ' Phase 1 - compress and encrypt the original file into a temporary file.
        Dim fs As FileStream = Nothing
        Dim fsTemp As FileStream = Nothing

        ' Integer, so the SIZE field is 4 bytes; it is set from the Long file length below.
        Dim numBytes As Integer

        Try
            fs = New FileStream(inputFile, FileMode.Open, FileAccess.Read)

            ' store this value for the original file size so that we can write it in phase 2 below.
            numBytes = fs.Length
            Dim sr As New BinaryReader(fs)

            fsTemp = New FileStream(TempFile, FileMode.Create, FileAccess.Write)
            Dim cs As CryptoStream = New CryptoStream(fsTemp, Encryptor, CryptoStreamMode.Write)

            ' Create a deflate output stream so that we make as small of a file as possible. 
            Dim ds As DeflateStream = New DeflateStream(cs, CompressionMode.Compress)

            ' write the encrypted AES key and iv to the temporary file so that they come ahead of the encrypted data.
            fsTemp.Write(EncryptedAES, 0, EncryptedAES.Length)
            ' Key and IV go straight to fsTemp, bypassing cs, so they stay unencrypted. This must
            ' happen before the first write to ds.
            fsTemp.Write(AES.IV, 0, AES.IV.Length)
            fsTemp.Flush()

            Dim Buffer As Byte()
            Do
                ' Read the file in chunks to avoid memory overflow
                Buffer = sr.ReadBytes(CInt(ChunkSize))

                ' An input of 0 bytes, or of an exact multiple of 32768, ends with a zero-length
                ' read. That read writes nothing and stops the loop.
                ds.Write(Buffer, 0, Buffer.Length)

                ' bw must be set and have WorkerReportsProgress enabled; otherwise this throws and
                ' Encrypt returns False.
                bw.ReportProgress(0)
            Loop Until Buffer.Length < ChunkSize

            ' Closing ds also closes cs and fsTemp, which writes the final padded block. This must
            ' happen before the temp file is reopened for hashing.
            ds.Close()
            fs.Close()

            ' Phase 2 - write the header and the encrypted temporary file to the output file.
            fs = New FileStream(TempFile, FileMode.Open, FileAccess.Read)
            fsTemp = New FileStream(outputFile, FileMode.Create, FileAccess.Write)
            Dim sw As BinaryWriter = New BinaryWriter(fsTemp)

            ' Get an MD5 hash on the temporary file so we can make sure the file wasn't tampered with later.
            Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider
            ' The hash covers the whole temp file: encrypted key, IV and ciphertext.
            Dim hash As Byte() = md5.ComputeHash(fs)
            ' ComputeHash reads to the end, so rewind before copying the same stream.
            fs.Position = 0

            ' Write the Header string "FFIECENC" to the output file. Then write the original file's size and MD5hash.
            sw.Write("FFIECENC".ToCharArray)
            ' The 8-character header is written as 8 ASCII bytes; this Integer adds 4 and the hash
            ' 16, as in the layout.
            sw.Write(numBytes)
            sw.Write(hash)

            ' Copy the temporary file created in phase 1 to the output file
            Buffer = New Byte(ChunkSize - 1) {}
            Dim numread As Integer
            Do
                numread = fs.Read(Buffer, 0, CInt(ChunkSize))

                sw.Write(Buffer, 0, numread)
            Loop Until numread < ChunkSize

        Catch ex As Exception
            LogError("Encrypt Failed - " & ex.Message)
            Return False
        Finally
            ' Finally also runs after the Return False in Catch, so the temp file is removed on
            ' failure as well.
            If fs IsNot Nothing Then
                fs.Close()
            End If

            If fsTemp IsNot Nothing Then
                fsTemp.Close()
            End If

            ' clean up temporary files when finished.
            File.Delete(TempFile)
        End Try

        Return True
    End Function
End Class
