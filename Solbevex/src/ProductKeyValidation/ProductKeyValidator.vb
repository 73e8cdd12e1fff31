Namespace ProductKeyValidation
''' <summary>
''' Decides in its constructor whether a code string is well formed and keeps the verdict in
''' m_isValid, which IsValid reports. Each constructor first strips a fixed wrapper and then checks
''' a 14-character body: positions 5 and 10 are "F", positions 1-4, 6-7 and 13-14 are decimal
''' digits, positions 8-9 and 11-12 are uppercase hex digits, and 6-7 repeat as 13-14. Two checksum
''' fields computed from the digit pairs must then match. Any runtime error goes to END1, so a
''' failure never leaves the object marked valid.
''' </summary>
Friend Class ProductKeyValidator

    Friend Sub New(ByVal freeCode As String, ByVal isUnique As Boolean)
        ' m_isValid starts False, so every early Return below means the code is rejected.
        On Error GoTo END1
        m_isValid = False
        ' test prefix and postfix of the string
        If Left(freeCode, 3) = "UCD" And Right(freeCode, 4) = "FREE" Then
            ' yes, extract only the FreeCode: deleting pre- and postfix
            freeCode = Mid(freeCode, 4, 14)
        Else
            Return
        End If
        ' test FreeCode for validity
        If Len(freeCode) <> 14 Or Mid(freeCode, 5, 1) <> "F" Or Mid(freeCode, 10, 1) <> "F" Or Mid(freeCode, 6, 2) <> Mid(freeCode, 13, 2) Then
            Return
        End If

        For i = 1 To 4
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H39 Then
                Return
            End If
        Next

        For i = 6 To 7
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H39 Then
                Return
            End If
        Next

        For i = 13 To 14
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H39 Then
                Return
            End If
        Next

        For i = 8 To 9
            ' Only characters 0-9 and A-F get through, so lowercase hex letters are rejected.
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H46 OrElse (Asc(Mid(freeCode, i, 1)) < &H41 And Asc(Mid(freeCode, i, 1)) > &H39) Then
                Return
            End If
        Next

        For i = 11 To 12
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H46 OrElse (Asc(Mid(freeCode, i, 1)) < &H41 And Asc(Mid(freeCode, i, 1)) > &H39) Then
                Return
            End If
        Next

        ' test the control character
        Dim part1 As String = Mid(freeCode, 1, 2)
        Dim part2 As String = Mid(freeCode, 3, 2)
        ' For example, 12345 used as parts 12, 34 and 56 means field 8-9 must be Hex(56-34) = "16"
        ' and field 11-12 must be Hex(34+12) = "2E".
        Dim part3 As String = Mid(freeCode, 6, 2)

        ' Hex adds no leading zero, so the two-character fields can only match results from 16 to
        ' 255. The difference part3 - part2 must therefore be at least 16, since a negative value
        ' becomes a long "FFFF..." string.
        If Mid(freeCode, 8, 2) <> Hex(CInt(part3) - CInt(part2)) Or Mid(freeCode, 11, 2) <> Hex(CInt(part2) + CInt(part1)) Then
            Return
        End If

        m_isValid = True
        Return

END1:
        m_isValid = False
        Return
    End Sub

    ''' <summary>
    ''' Checks the body the same way as the first constructor, but requires only the "COD" prefix
    ''' and keeps the rest of the string whole. Extra characters after the body therefore fail the
    ''' length test.
    ''' </summary>
    Friend Sub New(ByVal freeCode As String)
        On Error GoTo END1
        m_isValid = False
        ' test prefix of the string
        If Left(freeCode, 3) <> "COD" Then
            Return
        End If
        ' yes, extract only the FreeCode: deleting the prefix
        freeCode = Mid(freeCode, 4)

        ' test FreeCode for validity
        If Len(freeCode) <> 14 Or Mid(freeCode, 5, 1) <> "F" Or Mid(freeCode, 10, 1) <> "F" Or Mid(freeCode, 6, 2) <> Mid(freeCode, 13, 2) Then
            Return
        End If

        For i = 1 To 4
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H39 Then
                Return
            End If
        Next

        For i = 6 To 7
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H39 Then
                Return
            End If
        Next

        For i = 13 To 14
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H39 Then
                Return
            End If
        Next

        For i = 8 To 9
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H46 OrElse (Asc(Mid(freeCode, i, 1)) < &H41 And Asc(Mid(freeCode, i, 1)) > &H39) Then
                Return
            End If
        Next

        For i = 11 To 12
            If Asc(Mid(freeCode, i, 1)) < &H30 Or Asc(Mid(freeCode, i, 1)) > &H46 OrElse (Asc(Mid(freeCode, i, 1)) < &H41 And Asc(Mid(freeCode, i, 1)) > &H39) Then
                Return
            End If
        Next

        ' test the control character
        Dim part1 As String = Mid(freeCode, 1, 2)
        Dim part2 As String = Mid(freeCode, 3, 2)
        Dim part3 As String = Mid(freeCode, 6, 2)

        If Mid(freeCode, 8, 2) <> Hex(CInt(part3) - CInt(part2)) Or Mid(freeCode, 11, 2) <> Hex(CInt(part2) + CInt(part1)) Then
            Return
        End If

        m_isValid = True
        Return

END1:
        m_isValid = False
        Return
    End Sub

    ''' <summary>
    ''' Set only by the constructors, so the result cannot change after construction.
    ''' </summary>
    Private m_isValid As Boolean

    Friend ReadOnly Property IsValid() As Boolean
        Get
            Return m_isValid
        End Get
    End Property

End Class
End Namespace
