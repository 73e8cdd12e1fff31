' Collects a purchase key and an email address, checks each field as focus leaves it, and posts
' both to an activation service along with a hashed machine identifier, showing the server's reply
' text as it is. Both Validating handlers write one shared flag, which the activate button reads
' before sending. A cancelled validation keeps focus in the failing box. The cancel button is set
' up so that it can still close the form.
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net.Mail

Namespace Activation
Friend Class ActivationForm

    ''' <summary>
    ''' Written by both Validating handlers, so it holds the result of whichever field was validated
    ''' last. It starts False, so activation sends nothing until a field passes.
    ''' </summary>
    Dim isInputValid As Boolean

    ''' <summary>
    ''' This button has CausesValidation off and ends the modal form with a dialog result, which
    ''' validates nothing, so it closes the form even while a field is failing validation.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' UseShellExecute hands the address to the shell, which opens it in the default browser.
        Dim startInfo As New ProcessStartInfo() With {.FileName = "https://store.example/purchase/product", .UseShellExecute = True}
        System.Diagnostics.Process.Start(startInfo)
    End Sub

    ''' <summary>
    ''' MD5 gives 16 bytes, which become 32 uppercase hex characters. Those characters are encoded
    ''' as ASCII and then Base64. The 32 bytes become 44 Base64 characters, ending in one "="
    ''' because 32 mod 3 is 2. The same input always yields the same string.
    ''' </summary>
    Public Shared Function HashToBase64(ByVal input As String) As String
        Dim result As String
        Using md5Hasher As MD5 = System.Security.Cryptography.MD5.Create()
            Dim hash As Byte() = md5Hasher.ComputeHash(System.Text.Encoding.UTF8.GetBytes(input))

            Dim builder As New StringBuilder()
            For i As Integer = 0 To hash.Length - 1
                builder.Append(hash(i).ToString("X2"))
            Next

            result = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(builder.ToString))
        End Using

        Return result
    End Function

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click
        If isInputValid = True Then
            Try
                Dim client As New System.Net.WebClient
                ' The key and email go into the form body exactly as typed, next to a fixed
                ' company value and the machine identifier.
                Dim Data As String = String.Format("ckey={0}&customerMail={1}&company={2}&ObdJLIToro2SYe5KJC={3}", txtKey.Text, txtEmail.Text, "Zalrevia.HTMLEditor", GetMachineId())
                client.Headers.Add("user-agent", "YOUR_USER_AGENT")
                client.Headers.Add("content-type", "application/x-www-form-urlencoded")
                ' A failed connection or an error status makes UploadData throw, which leads to
                ' the catch below. On success, the reply bytes are decoded as ASCII and shown.
                Dim response As Byte() = client.UploadData("https://activation.example/activation", "POST", System.Text.Encoding.ASCII.GetBytes(Data))
                MsgBox(System.Text.Encoding.ASCII.GetString(response))

            Catch ex As Exception
                MsgBox("Error occured during request, cannot verify key. Please check your internet connection")
            End Try
        End If

    End Sub

    Private Function GetMachineId() As String
        Dim machineId As String
        ' The identifier comes from the machine name, then the salt text, then the user name. It
        ' stays the same for one user on one machine.
        machineId = HashToBase64(System.Environment.MachineName.ToString & "YOUR_MACHINE_SALT" & System.Environment.UserName)
        Return machineId
    End Function

    Private Sub txtEmail_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtEmail.Validating
        If txtEmail.Text = "" Then
            ErrorProvider1.SetError(sender, "You must enter a valid email address")
            isInputValid = False
            ' Cancelling keeps focus in the box until the user enters something valid.
            e.Cancel = True
            Exit Sub
        Else
            Try
                ' The MailAddress constructor throws on malformed text, so building it serves only
                ' as the format check.
                Dim Address As MailAddress = New MailAddress(txtEmail.Text)
                ErrorProvider1.SetError(sender, "")
                isInputValid = True
                e.Cancel = False
            Catch
                ErrorProvider1.SetError(sender, "You must enter a valid email address")
                isInputValid = False
                e.Cancel = True
            End Try
        End If
    End Sub

    Private Sub txtKey_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtKey.Validating
        If txtKey.Text = "" Then
            ErrorProvider1.SetError(sender, "You must enter your purchased key")
            isInputValid = False
            e.Cancel = True
            Exit Sub
        Else
            Try
                ' If the validator throws, the catch below treats the key the same as one that
                ' fails IsValid.
                Dim validator As New ProductKeyValidation.ProductKeyValidator(txtKey.Text)

                If validator.IsValid() Then
                    ErrorProvider1.SetError(sender, "")
                    isInputValid = True
                    e.Cancel = False
                Else
                    ErrorProvider1.SetError(sender, "Invalid activation key")
                    isInputValid = False
                    e.Cancel = True
                End If
            Catch
                ErrorProvider1.SetError(sender, "Invalid activation key")
                isInputValid = False
                e.Cancel = True
            End Try
        End If
    End Sub
End Class
End Namespace
