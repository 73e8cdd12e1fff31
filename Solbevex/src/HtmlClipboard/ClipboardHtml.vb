Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports App.Settings

Namespace HtmlClipboard
''' <summary>
''' The ClipboardHtml class converts the windows HTML clipboard
''' content into plain HTML and vice versa.
''' 
''' The windows clipboard model is unfortunately much more complex than
''' simple HTML and requires a lot cryptic headers and footers. So this
''' class is mainly concerned with cutting off the clipboard header and
''' footers and also calculating lengths and offsets correctly.
''' </summary>    
Friend Class ClipboardHtml

    ' These private variables store the version, the HTML, the fragment
    ' and the source URL found in the clipboard string.
    Private _version As String
    Private _HTMLString As String
    Private _fragmentString As String
    Private _baseURI As Uri


    ''' <summary>
    ''' Get the HTML clipboard content as it is passed as argument.
    ''' </summary>
    ''' <param name="p_lHwnd">Clipboard window handle.</param>
    ''' <returns>HTML clipboard string. If the clipboard contains no HTML
    ''' content, Nothing is returned.</returns>
    <SecurityCritical>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Public Shared Function ReadClipboardHtml(p_lHwnd As IntPtr) As String

        Dim l_lClipboardFormat As UInteger
        Dim l_hMem As IntPtr
        Dim sHTMLFormat = "HTML Format"
        Dim l_ptrData As IntPtr
        Dim l_uSize As UInteger
        Dim l_szData() As Byte
        Dim l_htmlClipboardString As String

        l_lClipboardFormat = NativeMethods.RegisterClipboardFormat(sHTMLFormat)
        l_htmlClipboardString = Nothing

        Try
            ' The clipboard is only opened when the format exists, and otherwise the result stays
            ' Nothing. GlobalSize reports the size of the memory block, which is decoded whole as
            ' UTF-8.
            If NativeMethods.IsClipboardFormatAvailable(l_lClipboardFormat) _
            AndAlso NativeMethods.OpenClipboard(p_lHwnd) Then

                ' The clipboard is unlocked and closed even when a read fails, so other programs
                ' can use it again.
                Try
                    l_hMem = NativeMethods.GetClipboardData(l_lClipboardFormat)
                    l_ptrData = NativeMethods.GlobalLock(l_hMem)
                    l_uSize = CType(NativeMethods.GlobalSize(l_hMem), UInteger)

                    ReDim l_szData(l_uSize - 1)

                    Marshal.Copy(l_ptrData, l_szData, 0, CInt(l_uSize))
                    l_htmlClipboardString = Encoding.UTF8.GetString(l_szData)
                Finally
                    Call NativeMethods.GlobalUnlock(l_hMem)
                    Call NativeMethods.CloseClipboard()
                End Try

            End If
        Catch
            ' If the native read fails, the same format is read through Windows Forms.
            l_htmlClipboardString = CStr(Clipboard.GetDataObject().GetData(DataFormats.Html, True))
            l_htmlClipboardString = Encoding.UTF8.GetString(Encoding.UTF8.GetBytes(l_htmlClipboardString))
        End Try

        Return l_htmlClipboardString

    End Function


    ''' <summary>
    ''' Get the HTML clipboard content as instance of the ClipboardHtml 
    ''' class.
    ''' </summary>
    ''' <param name="p_lHwnd">Clipboard window handle.</param>
    ''' <returns>Instance of the ClipboardHtml class.</returns>
    Public Shared Function FromClipboard(p_lHwnd As IntPtr) As ClipboardHtml

        Dim l_htmlClipboardString As String
        Dim l_htmlClipboardFormat As ClipboardHtml

        ' Any failure, including Nothing from ReadClipboardHtml when no HTML is on the clipboard,
        ' makes this return Nothing instead of throwing.
        Try
            l_htmlClipboardString = ClipboardHtml.ReadClipboardHtml(p_lHwnd)
            l_htmlClipboardFormat = New ClipboardHtml(l_htmlClipboardString)
        Catch
            l_htmlClipboardFormat = Nothing
        End Try

        Return l_htmlClipboardFormat

    End Function


    ''' <summary>
    ''' An empty or Nothing string gives an empty array. Text that survives a round trip through the
    ''' system default code page is re-encoded as UTF-8 only on runtime versions at or above the
    ''' listed one. Text that does not survive the round trip is always UTF-8.
    ''' </summary>
    Private Shared Function ConvertToUTF8(p_sourceString As String) As Byte()
        If String.IsNullOrEmpty(p_sourceString) Then
            Return New Byte() {}
        End If

        Dim result As Byte() = Nothing
        result = Encoding.Default.GetBytes(p_sourceString)

        Dim sourceString As String = Encoding.Default.GetString(result)

        Try
            If sourceString.Equals(p_sourceString) Then
                If Environment.Version.CompareTo(New Version("4.0.30319.17929")) >= 0 Then
                    result = Encoding.UTF8.GetBytes(p_sourceString)
                End If

            Else
                result = Encoding.UTF8.GetBytes(p_sourceString)
            End If
        Catch
            Return New Byte() {}
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Constructor that initializes the clipboard format class with
    ''' the contents of the HTML clipboard string passed as argument.
    ''' </summary>
    ''' <param name="p_htmlClipboardString">The HTML clipboard string 
    ''' which this instance should initialize from. The string passed 
    ''' to this constructor is expected to come from the windows HTML 
    ''' clipboard. It will not work on a simple HTML string.</param>
    Public Sub New(p_htmlClipboardString As String)

        MyBase.New()

        Dim l_StartHTML As Integer = 0
        Dim l_EndHTML As Integer = 0
        Dim l_StartFragment As Integer = 0
        Dim l_EndFragment As Integer = 0

        ' Use a regex expression to find the information about the string
        ' offsets and positions within the clipboard
        Dim l_Regex = New Regex("(?<name>[\w-]+):(?<value>.*?)\r\n", RegexOptions.Compiled Or RegexOptions.IgnoreCase)
        ' Names are lowercased below, so the header keys match in any case. The lazy value stops
        ' at the first CRLF.
        Dim l_Match = l_Regex.Match(p_htmlClipboardString)

        While l_Match.Success

            Dim l_name = l_Match.Groups(1).Value.ToLower()
            Dim l_value = l_Match.Groups(2).Value

            ' We found the information. Let's chop it up and assign
            ' it to our member variables
            Select Case l_name

                Case "version"
                    _version = l_value

                Case "starthtml"
                    ' Zero means "not seen yet", so a repeated key is rejected. EndHTML and
                    ' EndFragment are only accepted after their start key.
                    If l_StartHTML <> 0 Then
                        Throw New FormatException("Multiple StartHTML in the source string.")
                    End If

                    l_StartHTML = Integer.Parse(l_value)
                Case "endhtml"

                    If l_StartHTML = 0 Then
                        Throw New FormatException("StartHTML must be defined before EndHTML in the format section")
                    End If

                    l_EndHTML = Integer.Parse(l_value)

                    Try
                        ' The HTML range is cut from the bytes that ConvertToUTF8 returns. Any
                        ' failure here is swallowed, which leaves _HTMLString as Nothing.
                        Dim arr As Byte() = ConvertToUTF8(p_htmlClipboardString)
                        Dim tmp As Byte() = New [Byte](l_EndHTML - l_StartHTML - 1) {}
                        Array.Copy(arr, l_StartHTML, tmp, 0, l_EndHTML - l_StartHTML)
                        _HTMLString = Encoding.UTF8.GetString(tmp)
                    Catch exc As Exception
                    End Try

                Case "startfragment"

                    If l_StartFragment <> 0 Then
                        Throw New FormatException("Multiple StartFragment in the source string.")
                    End If

                    l_StartFragment = Integer.Parse(l_value)

                Case "endfragment"
                    If l_StartFragment = 0 Then
                        Throw New FormatException("StartFragment must be defined before EndFragment in the format section")
                    End If

                    l_EndFragment = Integer.Parse(l_value)

                    ' Fragment offsets index the UTF-8 bytes of the whole string. An out-of-range
                    ' pair throws out of the constructor, and FromClipboard turns that into
                    ' Nothing.
                    Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(p_htmlClipboardString)
                    _fragmentString = System.Text.Encoding.UTF8.GetString(bytes, l_StartFragment, l_EndFragment - l_StartFragment)

                Case "sourceurl"

                    _baseURI = New Uri(l_value)

            End Select

            l_Match = l_Match.NextMatch()
        End While

        ' One extracted part is enough. The instance is rejected only when neither the HTML nor
        ' the fragment was found.
        If _HTMLString Is Nothing AndAlso _fragmentString Is Nothing Then
            Throw New FormatException("Information provided does not have StartHTML, EndHTML, " & "StartFragment, or EndFragment information with optional SourceURL in " & "the format section")
        End If
    End Sub

    ''' <summary>
    ''' Version found in the HTML clipboard header.
    ''' </summary>
    Public ReadOnly Property GetVersion As String
        Get
            Return _version
        End Get
    End Property

    ''' <summary>
    ''' Extracted plain HTML. This is what was between the HTML clipboard
    ''' StartHTML and EndHTML offsets.
    ''' </summary>
    Public ReadOnly Property GetHtml As String
        Get
            Return _HTMLString
        End Get
    End Property

    ''' <summary>
    ''' Extracted HTML fragment. This is what was between the HTML clipboard
    ''' StartFragment and EndFragment offsets.
    ''' </summary>
    Public ReadOnly Property GetFragment As String
        Get
            Return _fragmentString
        End Get
    End Property

    ''' <summary>
    ''' Get the base URI associated with the original HTML (may be empty).
    ''' </summary>
    Public ReadOnly Property GetSourceUrl As Uri
        Get
            Return _baseURI
        End Get
    End Property

    ''' <summary>
    ''' Offsets are written as eight zero-padded digits, so 226 becomes "00000226". Offsets must
    ''' stay below 100,000,000, or the number is wider than its placeholder and every later offset
    ''' shifts.
    ''' </summary>
    Private Shared Function FormatOffset(p As Integer) As String
        Return String.Format("{0:D8}", p)
    End Function

    ''' <summary>
    ''' Puts the given HTML string into the windows HTML clipboard.
    ''' </summary>
    ''' <param name="p_sHtml">The HTML to put on the clipboard.</param>
    ''' <param name="p_sTxt">The plain text to put on the clipboard.</param>
    Public Shared Sub CopyHtml(ByVal p_sHtml As String, ByVal p_sTxt As String)
        SetClipboardData(p_sHtml, Nothing, Nothing, p_sTxt)
    End Sub


    ''' <summary>
    ''' Puts the given HTML string into the windows HTML clipboard. Since the
    ''' HTML clipboard contains also lots of system information, certain text
    ''' will be added around the given HTML text. The header looks like this.
    '''
    ''' Version:1.0
    ''' StartHTML:000000226
    ''' EndHTML:000001115
    ''' StartFragment:000000631
    ''' EndFragment:000001081
    '''
    ''' followed by the actual HTML fragment.
    ''' </summary>
    Public Shared Sub SetClipboardData(ByVal p_sHtml As String, p_sourceUri As String, p_destinationUri As Uri, ByVal p_sTxt As String)
        If p_sourceUri Is Nothing Then p_sourceUri = "file://HtmlClipboardUtils/HtmlClipboardFormat.cs"

        Dim l_sb As New StringBuilder()

        ' Each placeholder is eight characters, as wide as the eight-digit number that later
        ' replaces it. Because the width does not change, the offsets measured further down still
        ' hold after the replacements.
        Dim l_sHeader As String = "Version:1.0" & vbCrLf & _
                                  "StartHTML:<<<<<<<1" & vbCrLf & _
                                  "EndHTML:<<<<<<<2" & vbCrLf & _
                                  "StartFragment:<<<<<<<3" & vbCrLf & _
                                  "EndFragment:<<<<<<<4" & vbCrLf

        Dim l_sStartHTML As String = "SourceURL:" & p_sourceUri & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml""><body><div>"

        Dim l_sEndHTML As String = "</div></body></html>"

        l_sb.Append(l_sHeader)

        ' The DestinationURL line is appended before StartHTML is measured, so it falls in the
        ' header and outside the HTML range.
        If p_destinationUri IsNot Nothing Then
            l_sb.AppendFormat("DestinationURL:{0}" & vbCrLf, p_destinationUri)
        End If

        ' Calculate offsets
        Dim l_iStartHTML As Integer = Encoding.UTF8.GetByteCount(l_sb.ToString())
        l_sb.Append(l_sStartHTML)

        ' All offsets are UTF-8 byte counts, not character counts. Each one is taken before the
        ' next part is appended, so a non-ASCII character in the prefix moves every offset after
        ' it by its extra bytes.
        Dim l_iStartFragment As Integer = Encoding.UTF8.GetByteCount(l_sb.ToString())
        l_sb.Append(p_sHtml)

        Dim l_iEndFragment As Integer = Encoding.UTF8.GetByteCount(l_sb.ToString())
        l_sb.Append(l_sEndHTML)

        Dim l_iEndHTML As Integer = Encoding.UTF8.GetByteCount(l_sb.ToString())

        ' Build clipboard string
        l_sb.Replace("<<<<<<<1", FormatOffset(l_iStartHTML))
        l_sb.Replace("<<<<<<<2", FormatOffset(l_iEndHTML))
        l_sb.Replace("<<<<<<<3", FormatOffset(l_iStartFragment))
        l_sb.Replace("<<<<<<<4", FormatOffset(l_iEndFragment))

        Dim l_sHtmlClipboardString As String = l_sb.ToString()

        Clipboard.Clear()

        Try
            Dim obj As New DataObject()

            ' The HTML payload goes in as a UTF-8 byte stream, because the header offsets count
            ' UTF-8 bytes.
            obj.SetData(DataFormats.Html, New IO.MemoryStream(Encoding.UTF8.GetBytes(l_sHtmlClipboardString)))
            obj.SetData(DataFormats.Text, p_sTxt)

            ' Unicode text is added only when plain text was given.
            If p_sTxt IsNot Nothing Then
                obj.SetData(DataFormats.UnicodeText, p_sTxt)
            End If

            Clipboard.SetDataObject(obj)

        Catch
            ' If building the data object fails, only the HTML string is placed, with no
            ' plain-text copy.
            Clipboard.SetText(l_sHtmlClipboardString, TextDataFormat.Html)
        End Try
    End Sub


    ''' <summary>
    ''' Check if there is text on the clipboard in the HTML format.
    ''' </summary>
    ''' <returns>True if there is HTML on the clipboard, false otherwise.
    ''' </returns>
    Friend Shared Function ContainsHtml() As Boolean
        Try
            If Clipboard.GetDataObject() IsNot Nothing Then
                Dim formats = Clipboard.GetDataObject().GetFormats()
                ' Format names are compared case-insensitively as substrings. Any exception counts
                ' as no HTML.
                Return Array.FindIndex(formats, Function(s) s.ToLower().Contains("html format")) >= 0
            Else
                Return False
            End If
        Catch
            Return False
        End Try
    End Function

End Class
End Namespace
