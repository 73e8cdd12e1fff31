Namespace SystemInfo

#Region " System Specs "

    Friend Module OperatingSystemNames

        ''' <summary>
        ''' Maps the major and minor parts of Environment.OSVersion to a name; the build number is
        ''' never read.
        ''' </summary>
        Friend Function GetWindowsVersionName() As String

            Dim osVersion As OperatingSystem = Environment.OSVersion
            Dim name As String = "Unknown"

            ' Any major version not listed yields "Unknown".
            Select Case osVersion.Version.Major

                Case 6

                    ' Under major 6, minor 0 keeps "Unknown", and any minor above 1 gives "Windows
                    ' 8", so 6.2 and 6.3 both give "Windows 8".
                    If osVersion.Version.Minor = 1 Then name = "Windows 7"
                    If osVersion.Version.Minor > 1 Then name = "Windows 8"

                Case 10
                    name = "Windows 10"

                Case Else
                    name = "Unknown"

            End Select

            Return name
        End Function

    End Module

#End Region

End Namespace
