' Checks a licence key once, in the constructor, and exposes the result through the read-only
' isValid. The key needs a KPH prefix, a fixed 14-character layout, and two hex fields that must
' equal a difference and a sum of its digit fields. Any failed check or runtime error leaves
' isValid false.
Namespace Solbevex
Class Licence
    Private _isValid As Boolean
    Public ReadOnly Property isValid() As Boolean
        Get
            Return _isValid
        End Get
    End Property

    Public Sub New(ByVal strLicKey As String)
        On Error GoTo err
        _isValid = False
        If Left(strLicKey, 3) = "KPH" Then
            strLicKey = Mid(strLicKey, 4)
        Else
            Exit Sub
        End If

        ' After the prefix the layout is NNNN-NNHH-HHNN, where N is a decimal digit and H an
        ' uppercase hex digit, and the final pair repeats positions 6-7.
        If Len(strLicKey) <> 14 Or Mid(strLicKey, 5, 1) <> "-" Or Mid(strLicKey, 10, 1) <> "-" Then Exit Sub
        If Mid(strLicKey, 6, 2) <> Mid(strLicKey, 13, 2) Then Exit Sub

        Dim i As Integer

        For i = 1 To 4
            If Asc(Mid(strLicKey, i, 1)) < 48 Or Asc(Mid(strLicKey, i, 1)) > 57 Then Exit Sub
        Next i

        For i = 6 To 7
            If Asc(Mid(strLicKey, i, 1)) < 48 Or Asc(Mid(strLicKey, i, 1)) > 57 Then Exit Sub
        Next i

        For i = 13 To 14
            If Asc(Mid(strLicKey, i, 1)) < 48 Or Asc(Mid(strLicKey, i, 1)) > 57 Then Exit Sub
        Next i

        For i = 8 To 9
            If Asc(Mid(strLicKey, i, 1)) < 48 Or Asc(Mid(strLicKey, i, 1)) > 70 Then Exit Sub
            If Asc(Mid(strLicKey, i, 1)) < 65 And Asc(Mid(strLicKey, i, 1)) > 57 Then Exit Sub

        Next i

        For i = 11 To 12
            If Asc(Mid(strLicKey, i, 1)) < 48 Or Asc(Mid(strLicKey, i, 1)) > 70 Then Exit Sub
            If Asc(Mid(strLicKey, i, 1)) < 65 And Asc(Mid(strLicKey, i, 1)) > 57 Then Exit Sub
        Next i

        Dim strVar1 As String
        Dim strVar2 As String
        Dim strVar3 As String

        strVar1 = Mid(strLicKey, 1, 2)
        strVar2 = Mid(strLicKey, 3, 2)
        strVar3 = Mid(strLicKey, 6, 2)

        ' For digits 12, 34 and 56, positions 8-9 must read 16 (56-34=22) and 11-12 must read 2E
        ' (34+12=46). A result below 16 or negative gives a Hex string that is not two characters
        ' long, so it never matches.
        If Mid(strLicKey, 8, 2) <> Hex(CInt(strVar3) - CInt(strVar2)) Then Exit Sub
        If Mid(strLicKey, 11, 2) <> Hex(CInt(strVar2) + CInt(strVar1)) Then Exit Sub

        _isValid = True
        Exit Sub
err:
        _isValid = False
    End Sub
End Class
End Namespace
