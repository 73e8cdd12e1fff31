Imports CookieStrings
Imports HtmlClipboard
Imports ProductKeyValidation

' The rules that the licence, the style editing, the clipboard paste and the property grid rest on.
Public Class RulesTests

    <Theory>
    <InlineData("COD1234F5010F2E5")>
    <InlineData("COD1234F5011F2E50")>
    <InlineData("COD12A4F5010F2E50")>
    <InlineData("COD1234G5010F2E50")>
    Public Sub ProductKeyValidatorRejectsKeysThatBreakARule(key As String)
        ' The four keys differ from one another: one is a character short, one has 5011 for 5010,
        ' one has A for a digit, and one has G for F. Each one fails on its own, again with the
        ' UCD prefix and FREE suffix under the True flag, and again with an unknown prefix; Mid
        ' drops the first three characters.
        Assert.False(New ProductKeyValidator(key).IsValid)
        Assert.False(New ProductKeyValidator("UCD" & Mid(key, 4) & "FREE", True).IsValid)
        Assert.False(New ProductKeyValidator("XYZ" & Mid(key, 4)).IsValid)
    End Sub

    <Fact>
    Public Sub KeyValueStoreParsesAndRewritesPairs()
        ' Keys match without regard to case, and a later duplicate replaces the earlier value.
        ' Empty segments are skipped, and a segment without a colon or with two colons is not
        ' stored.
        Dim store As New KeyValueStore(" Color : red ;; width:10;bad;k:a:b;color:blue")
        Assert.Equal("blue", store.GetValue("COLOR"))
        Assert.Equal("10", store.GetValue("width"))
        Assert.False(store.ContainsKey("bad"))
        Assert.Null(store.GetValue("k"))
        store.SetKey("Height", "5")
        store.RemoveKey("width")
        ' The rewritten text uses lowercase keys, no spaces and insertion order, so color keeps
        ' its first position with its last value.
        Assert.Equal("color:blue;height:5", store.GetRawValue())
    End Sub

    Private Shared Function ClipboardText(html As String, fragment As String) As String
        ' Each offset is padded to eight digits, so the header's length does not depend on the
        ' values it holds.
        Dim header As String = "Version:0.9" & vbCrLf & "StartHTML:{0:D8}" & vbCrLf & "EndHTML:{1:D8}" & vbCrLf & "StartFragment:{2:D8}" & vbCrLf & "EndFragment:{3:D8}" & vbCrLf & "SourceURL:http://example.org/a" & vbCrLf
        ' Formatting with zeros gives the header length, which is where the html starts; the
        ' fragment's offset is that length plus its index in the html.
        Dim start As Integer = String.Format(header, 0, 0, 0, 0).Length
        Dim fragmentStart As Integer = start + html.IndexOf(fragment)
        Return String.Format(header, start, start + html.Length, fragmentStart, fragmentStart + fragment.Length) & html
    End Function

    <Fact>
    Public Sub ClipboardHtmlReadsTheOffsetsOfItsHeader()
        ' Deleting first means the check below reflects only this read, not a file left by an
        ' earlier run.
        IO.File.Delete("htmlclipboard.txt")
        Dim clip As New ClipboardHtml(ClipboardText("<html><body><b>bold</b></body></html>", "<b>bold</b>"))
        ' Reading writes no file into the working folder.
        Assert.False(IO.File.Exists("htmlclipboard.txt"))
        Assert.Equal("0.9", clip.GetVersion)
        Assert.Equal("<html><body><b>bold</b></body></html>", clip.GetHtml)
        Assert.Equal("<b>bold</b>", clip.GetFragment)
        Assert.Equal("http://example.org/a", clip.GetSourceUrl.ToString())
    End Sub

    <Fact>
    Public Sub ClipboardHtmlRejectsAHeaderWithoutOffsets()
        ' A header with no offsets, or with EndHTML alone, is rejected with FormatException.
        Assert.Throws(Of FormatException)(Function() New ClipboardHtml("Version:0.9" & vbCrLf & "<b>x</b>"))
        Assert.Throws(Of FormatException)(Function() New ClipboardHtml("Version:0.9" & vbCrLf & "EndHTML:00000010" & vbCrLf))
    End Sub

    <Fact>
    Public Sub TheImagesAlignInThePropertyGridOffersTheAlignListOfTheOtherElements()
        ' The Align values come from the property's TypeConverter through TypeDescriptor, just as
        ' the property grid reads them.
        Dim alignValues = Function(element As Type) ComponentModel.TypeDescriptor.GetProperties(element)("Align").Converter.GetStandardValues().Cast(Of String)()
        Assert.Equal(alignValues(GetType(Solbevex.HTML_P)), alignValues(GetType(Solbevex.HTML_Img)))
        Assert.Contains("center", alignValues(GetType(Solbevex.HTML_Img)))
    End Sub

    <Fact>
    Public Sub TheNumericBoxDropsTypedLetters()
        Using form As New Form(), box As New Solbevex.NumericTextBox()
            form.Controls.Add(box)
            form.Show()
            ' Each character as the window receives it when typed.
            For Each c In "a1b2"
                Dim typed = Message.Create(box.Handle, &H102, New IntPtr(AscW(c)), IntPtr.Zero)
                ' Control's WndProc is looked up, but reflection calls it virtually, so the box's
                ' own override handles the character.
                GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {typed})
            Next
            ' Letters are dropped and digits kept: "a1b2" becomes "12".
            Assert.Equal("12", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AnImageSourceTypedInTheGridResolvesParentFoldersAgainstTheBase()
        Dim image As New Solbevex.HTML_Img() With {.BaseURL = "http://example.org/site/pages/"}
        ' From the folder pages/, "../" goes up to site/, so img/a.png resolves under site/.
        Assert.Equal("http://example.org/site/img/a.png", image.ResolveUrl("../img/a.png"))
    End Sub

End Class
