' Loads a license key and checks it against an embedded RSA public key and against the current
' machine and user. The constructor takes the key text directly, or reads licence.key beside the
' launching executable, falling back to the folder of the assembly holding HTMLEditControl. It
' splits the text into a 172-character Base64 signature and a trailing machine hash.
' VerifySignature checks the signature over the ASCII bytes of the id. MatchesMachine compares the
' stored tail with an MD5-based hash of machine and user names, and IsInvalidKey defers to
' ProductKeyValidator. The checks only read the state the constructor set and never reload the
' file.
#Region "Imports"
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
#End Region

Namespace Licensing
    Friend Class LicenseChecker

        Private fineId As String = ""
        Private keySignature As String = ""
        Private machineHash As String

        Public Sub New(FINE_ID As String)
            fineId = FINE_ID
            Try
                ' A successful read exits here, so the assembly-folder lookup below is skipped. A
                ' file shorter than 172 characters makes Substring throw before any field is set,
                ' which is swallowed, so the second location is still tried.
                If My.Computer.FileSystem.FileExists(IO.Path.GetDirectoryName(Environment.GetCommandLineArgs(0)) + "\licence.key") Then
                    Dim KS As String = My.Computer.FileSystem.ReadAllText(IO.Path.GetDirectoryName(Environment.GetCommandLineArgs(0)) + "\licence.key")
                    keySignature = KS.Substring(0, 172)
                    machineHash = KS.Substring(172)
                    Exit Sub
                End If
            Catch
            End Try

            Try
                If My.Computer.FileSystem.FileExists(IO.Path.GetDirectoryName(Assembly.GetAssembly(GetType(Solbevex.HTMLEditControl)).Location) + "\licence.key") Then
                    Dim KS As String = My.Computer.FileSystem.ReadAllText(IO.Path.GetDirectoryName(Assembly.GetAssembly(GetType(Solbevex.HTMLEditControl)).Location) + "\licence.key")
                    keySignature = KS.Substring(0, 172)
                    machineHash = KS.Substring(172)
                End If
            Catch ex As Exception
            End Try

        End Sub

        <DebuggerHidden>
        Public Sub New(FINE_ID As String, KEY_File As String)
            Try
                fineId = FINE_ID
                ' Key text shorter than 172 characters throws before assignment, leaving
                ' keySignature empty and machineHash Nothing, so VerifySignature and
                ' MatchesMachine both return False.
                keySignature = KEY_File.Substring(0, 172)
                machineHash = KEY_File.Substring(172)
            Catch
            End Try
        End Sub

        <DebuggerHidden>
        Friend Function MatchesMachine() As Boolean

            'verify 
            Try

                ' machineHash stays Nothing when no key text was loaded. Otherwise the tail is
                ' compared exactly as read, including any trailing characters in the file.
                If machineHash Is Nothing Then Return False
                If (GetMachineHash() = machineHash) Then Return True Else Return False

            Catch
                Return False
            End Try

        End Function

        <DebuggerHidden>
        Private Shared Function HashText(text As String) As String
            ' Null or empty input returns a fixed constant instead of a computed hash.
            If text Is Nothing Or text = "" Then Return "e3cb1734b608dd6d41e449609f2537c8"

            Try
                Dim result As String
                Dim strBuilder As StringBuilder
                Using md5 = System.Security.Cryptography.MD5.Create()
                    ' The 16 MD5 bytes become 32 lowercase hex characters, whose ASCII bytes are
                    ' then Base64-encoded into 44 characters. The file's tail after the signature
                    ' must therefore be exactly those 44 characters to match.
                    Dim data As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(text))
                    strBuilder = New StringBuilder()
                    For i As Integer = 0 To data.Length - 1
                        strBuilder.Append(data(i).ToString("x2"))
                    Next i
                    result = Convert.ToBase64String(System.Text.ASCIIEncoding.ASCII.GetBytes(strBuilder.ToString()))
                End Using
                Return result
            Catch
                Return "HASH_ERROR"
            End Try
        End Function

        <DebuggerHidden>
        Private Function GetMachineHash() As String
            Try
                ' Machine name and user name are joined with ";", so the hash changes if either
                ' the computer or the signed-in account changes.
                Return HashText(Environment.MachineName.ToString & ";" & Environment.UserName)
            Catch
                Return "e3cb1734b608dd6d41e449609f2537c8"
            End Try
        End Function

        <DebuggerHidden>
        Friend Function IsInvalidKey() As Boolean
            ' A new validator is built from the id on every call, and its result does not depend
            ' on the signature or machine checks.
            Return (New ProductKeyValidation.ProductKeyValidator(fineId).IsValid() = False)
        End Function

        <DebuggerHidden>
        Friend Function VerifySignature() As Boolean
            ' An RSACryptoServiceProvider instance with a 1024-bit key length
            Dim RSAalg As New RSACryptoServiceProvider(1024)
            ' Only the public modulus and exponent are loaded, so this provider can verify
            ' signatures but not create them.
            RSAalg.FromXmlString("<RSAKeyValue><Modulus>1+NZpfzCi2aJzk1gEZkXScw/ZEF7P9Al13Xh/bVqBtm9bJXz/YL70iw+tGi315NesiNm7abBfYZNGbZE0psDO//PfOeSAyuBwPOPWRbgJpR2sdHg3zkJf3QDRwn32kETXD19P9mHXofdCam8AcDIK9nA+2/SDq4QHLtViQADbr0=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>")
            ' Export the key information to an RSAParameters object.
            Dim rsaParam As RSAParameters = RSAalg.ExportParameters(False)
            'verify 

            Try

                If keySignature Is Nothing OrElse keySignature = "" Then Return False
                ' A 1024-bit key gives 128-byte signatures, which Base64 encodes as exactly 172
                ' characters, the length split off in the constructor. Text that is not valid
                ' Base64 throws here and yields False.
                Return VerifySignedData(System.Text.ASCIIEncoding.ASCII.GetBytes(fineId), System.Convert.FromBase64String(keySignature), rsaParam)

            Catch
                Return False
            End Try

        End Function

        <DebuggerHidden>
        Private Function VerifySignedData(data As Byte(), sig As Byte(), rsaParam As RSAParameters) As Boolean
            ' The SHA-256 hash of data is compared with the hash recovered from sig under the
            ' imported public key, and any mismatch returns False rather than throwing.
            Try
                ' Create a new RSA signing object.
                Dim signer As New RSACryptoServiceProvider()

                ' Import key parameters into RSA.
                signer.ImportParameters(rsaParam)

                ' Verify the data using the signature.  Pass a new instance of SHA256
                ' to specify the hashing algorithm.
                Return signer.VerifyData(data, SHA256.Create(), sig)
            Catch e As CryptographicException
                Return False
            Catch
                Return False
            End Try
        End Function

    End Class

End Namespace
