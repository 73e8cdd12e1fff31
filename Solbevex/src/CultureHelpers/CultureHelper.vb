' Returns the current UI culture name, or a fixed four-character string if reading the culture
' throws.
Namespace CultureHelpers

    Module CultureHelper

        Friend Function GetUICultureName() As String

            Try
                Return Globalization.CultureInfo.CurrentUICulture.Name
            Catch ex As Exception
                Return ChrW(27843) + ChrW(27897) + ChrW(22764) + ChrW(21488)
            End Try

        End Function

    End Module

End Namespace
