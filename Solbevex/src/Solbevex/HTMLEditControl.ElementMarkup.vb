Imports System.Security
Imports System.Security.Permissions
Imports Solbevex.mshtml
Imports Browsing

Namespace Solbevex

Partial Public Class HTMLEditControl : Inherits UserControl

#Region "Private Class Functions/Subroutines and Functions"
#Region "Native Click passthroughs"
    ''' <summary>
    ''' Returns how many characters of text lie between the start of e and the caret, measured as
    ''' the text length of a range clipped at the caret. Example: in &lt;h1&gt;Hello&lt;/h1&gt; with
    ''' the caret after "Hel", the range holds "Hel" and the result is 3.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Function GetElementStartOffset(e As HtmlElement) As Integer
        Try
            ' A control selection, such as a selected image, has no text position inside e, so it
            ' counts as offset 0.
            If TypeOf CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange Is IHTMLControlRange Then
                Return 0
            End If
            ' Each createRange call yields a separate range, so moving r2 onto the element leaves
            ' r1 marking the selection.
            Dim r1 As IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, IHTMLTxtRange)
            Dim r2 As IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, IHTMLTxtRange)
            r2.moveToElementText(e.DomElement)
            ' Moves the element range's end back to the caret's start, so r2 runs from the element
            ' start to the caret.
            r2.setEndPoint("EndToStart", r1)
            ' A range with no text counts as offset 0.
            If CObj(r2).text IsNot Nothing Then
                GetElementStartOffset = CObj(r2).text.Length
            Else
                GetElementStartOffset = 0
            End If
            ' Both ranges are released on the success path before the function returns the length
            ' stored in its name.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(r1)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(r2)
        Catch
            ' Any COM or cast failure also yields 0.
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Returns the markup of e on one side of the caret. fromEnd True keeps the part from e's start
    ''' up to the caret; False moves the range start to the caret and keeps the rest up to e's end.
    ''' Example: &lt;h1&gt;Hello world&lt;/h1&gt; with the caret after "Hello" gives "Hello" for
    ''' True and " world" for False. WrapElementWithTag uses True for the head and False for the
    ''' tail.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Function GetInnerMarkup(e As HtmlElement, fromEnd As Boolean) As String
        Try
            Dim r1 As IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, IHTMLTxtRange)
            Dim r2 As IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, IHTMLTxtRange)
            r2.moveToElementText(e.DomElement)
            If fromEnd = True Then
                r2.setEndPoint("EndToStart", r1)
            Else
                r2.setEndPoint("StartToStart", r1)
            End If
            GetInnerMarkup = CObj(r2).htmlText
            System.Runtime.InteropServices.Marshal.ReleaseComObject(r1)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(r2)
        Catch
            ' Callers turn Nothing into "" with If(..., "").
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Tests whether one boundary of e coincides with the selection: its start when atStart is
    ''' True, otherwise its end. compareEndPoints gives 0 only for equal points. With a collapsed
    ''' caret, atStart False asks whether the caret sits at the very end of e.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Function IsSelectionEqualToElement(e As HtmlElement, atStart As Boolean) As Boolean
        Try
            Dim r1 As IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, IHTMLTxtRange)
            Dim r2 As IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, IHTMLTxtRange)
            r2.moveToElementText(e.DomElement)
            If atStart = True Then
                IsSelectionEqualToElement = r2.compareEndPoints("StartToStart", r1) = 0
            Else
                IsSelectionEqualToElement = r2.compareEndPoints("EndToEnd", r1) = 0
            End If
            System.Runtime.InteropServices.Marshal.ReleaseComObject(r1)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(r2)
        Catch
            ' Failure reads as "not equal", which makes WrapElementWithTag take its splitting
            ' path.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts the text from the start of e to the end of the selection (EndToEnd), unlike
    ''' GetElementStartOffset, which stops at the selection's start. This overload takes a raw
    ''' IHTMLElement.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Function GetElementOffset(e As IHTMLElement) As Integer
        Try
            If TypeOf CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange Is IHTMLControlRange Then
                Return 0
            End If
            Dim r1 As IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, IHTMLTxtRange)
            Dim r2 As IHTMLTxtRange = CType(CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.createRange, IHTMLTxtRange)
            r2.moveToElementText(e)
            r2.setEndPoint("EndToEnd", r1)
            ' If the range text is Nothing, this line throws and the catch returns 0.
            GetElementOffset = CObj(r2).text.Length
            System.Runtime.InteropServices.Marshal.ReleaseComObject(r1)
            System.Runtime.InteropServices.Marshal.ReleaseComObject(r2)
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Walks down first children only, never siblings, until it reaches a node whose nodeType is 3,
    ''' the DOM text node type. Example: &lt;p&gt;&lt;b&gt;Hi&lt;/b&gt;&lt;/p&gt; yields the "Hi"
    ''' node.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Function FindFirstTextNode(e As IHTMLDOMNode) As IHTMLDOMNode
        Try
            If Not e.nodeType = 3 Then
                ' When a first child is missing, e is Nothing on the next call, reading nodeType
                ' throws, and the catch yields Nothing.
                Return FindFirstTextNode(e.firstChild)
            Else
                Return e
            End If
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Places a new element with tagName relative to e and returns it, or Nothing after raising
    ''' OperationError. A paragraph gets the new element as its last child. Any other element is
    ''' split at the caret or followed by the new element, and the caret position is read through
    ''' IsSelectionEqualToElement and GetInnerMarkup.
    ''' </summary>
    <SecurityCritical, SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
    Private Function WrapElementWithTag(e As HtmlElement, tagName As String) As HtmlElement
        ' A non-empty selection is cleared first, so the split below works from a caret rather
        ' than a selected span.
        If CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.type <> "None" Then
            CObj(CType(_browser.Document.DomDocument, IHTMLDocument2)).selection.empty()
        End If
        ' The comparison is lower-cased because the engine may report tag names in upper case.
        If e.TagName.ToLower = "p" Then
            Dim newElement As HtmlElement
            Try
                ' Inside a paragraph, the new element is appended as its last child instead of
                ' splitting it.
                newElement = e.InsertAdjacentElement(HtmlElementInsertionOrientation.BeforeEnd, _browser.Document.CreateElement(tagName))
                Return newElement
            Catch ex As Exception
                RaiseEvent OperationError(Me, New OperationErrorEventArgs("Error inserting an element into a paragraph.", ex.Message))
                Return Nothing
            End Try
        Else
            Try
                Dim newElement As HtmlElement
                ' When the caret is inside e, e is split into head, new element and tail. Example:
                ' <h1>Hello world</h1> with the caret after "Hello" becomes <h1>Hello</h1>, the
                ' new element, then <h1> world</h1>.
                If IsSelectionEqualToElement(e, False) = False Then
                    ' The copy keeps e's tag, class, style and alignment, so the tail looks
                    ' unchanged.
                    Dim tail As HtmlElement = _browser.Document.CreateElement(e.TagName)
                    ' The new element starts empty; only tail receives copied markup.
                    newElement = _browser.Document.CreateElement(tagName)
                    ' GetAttribute returns "" for an absent attribute, so only attributes present
                    ' on e are copied.
                    If e.GetAttribute("classname") <> "" Then
                        tail.SetAttribute("classname", e.GetAttribute("classname"))
                    End If
                    If e.GetAttribute("Style") <> "" Then
                        tail.SetAttribute("Style", e.GetAttribute("Style"))
                    End If
                    If e.GetAttribute("Align") <> "" Then
                        tail.SetAttribute("Align", e.GetAttribute("Align"))
                    End If
                    If e.GetAttribute("AlignMent") <> "" Then
                        tail.SetAttribute("AlignMent", e.GetAttribute("AlignMent"))
                    End If
                    ' The tail must be read before the next line replaces e's content, since both
                    ' reads measure the caret against e's current markup.
                    tail.InnerHtml = If(GetInnerMarkup(e, False), "")
                    e.InnerHtml = If(GetInnerMarkup(e, True), "")
                    ' An empty tail adds no copy; the new element goes straight after e.
                    If tail.InnerHtml <> "" Then
                        ' Inserting tail after e and then the new element before tail gives the
                        ' order e, new element, tail.
                        e.InsertAdjacentElement(HtmlElementInsertionOrientation.AfterEnd, tail)
                        tail.InsertAdjacentElement(HtmlElementInsertionOrientation.BeforeBegin, newElement)
                    Else
                        e.InsertAdjacentElement(HtmlElementInsertionOrientation.AfterEnd, newElement)
                    End If
                Else
                    ' The caret is already at e's end, so nothing is split and e keeps all its
                    ' markup.
                    newElement = _browser.Document.CreateElement(tagName)
                    e.InsertAdjacentElement(HtmlElementInsertionOrientation.AfterEnd, newElement)
                    ' In Visual Basic a string compared to Nothing is also equal when it is "", so
                    ' an empty element is removed as well as the "<p> </p>" placeholder.
                    If e.InnerHtml = Nothing OrElse e.InnerHtml.ToLower = "<p> </p>" Then
                        ' e is detached through its parent's DOM element, so the returned new
                        ' element takes its place in the flow.
                        e.Parent.DomElement.removeChild(e.DomElement)
                    End If
                End If
                Return newElement
            Catch ex As Exception
                RaiseEvent OperationError(Me, New OperationErrorEventArgs("Error wrapping a heading with a paragraph.", ex.Message))
                Return Nothing
            End Try
        End If

    End Function

    ''' <summary>
    ''' Tags listed here are treated apart from ordinary tags; the list currently holds one name.
    ''' </summary>
    Private Function IsSpecialTag(tagName As String) As Boolean
        ' Matched without regard to case, as the engine reports tag names in upper case. A Nothing
        ' tagName throws and yields False.
        Try
            Return Array.Exists(New String() {"blockquote"}, Function(item) tagName.Equals(item, StringComparison.OrdinalIgnoreCase))
        Catch
            Return False
        End Try
    End Function

    Private Function IsKnownTagName(tagName As String) As Boolean
        ' Same rule: matched without regard to case, and False for Nothing.
        Try
            ' A tag name absent from this list yields False, as does any lookup that throws.
            Return Array.Exists(New String() {"a", "b", "big", "blockquote", "br", "center", "dir", "div", "em", "font", "h1", "h2", "h3", "h4", "h5", "h6", "hr", "i", "img", "li", "menu", "ol", "p", "pre", "s", "small", "span", "strike", "strong", "sub", "sup", "table", "td", "th", "tr", "u", "ul"}, Function(item) tagName.Equals(item, StringComparison.OrdinalIgnoreCase))
        Catch
            Return False
        End Try
    End Function

#End Region
#End Region
End Class
End Namespace
