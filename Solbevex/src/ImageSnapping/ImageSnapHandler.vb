' Keeps an image's proportions while it is resized in the editor by rewriting the proposed
' rectangle in the SnapRect callback. The first size seen for each image is cached and used both
' as the aspect ratio and as an upper bound. An image can be shrunk freely but never grows past
' that first size.
Imports Solbevex.mshtml

Namespace ImageSnapping
Friend Class ImageSnapHandler
    Implements IHTMLEditHost

    ''' <summary>
    ''' Holds the size captured the first time each image is snapped, keyed by element id and
    ''' source. Entries are never replaced or removed.
    ''' </summary>
    Private ReadOnly m_OriginalSizes As New Dictionary(Of String, Size)

    Private Sub IHTMLEditHost_SnapRect(ByVal e As IHTMLElement, ByRef p As RECT, ByVal eHandle As SnapEdge) Implements IHTMLEditHost.SnapRect
        Dim img As ComInterfaces.IHTMLImgElement = TryCast(e, ComInterfaces.IHTMLImgElement)
        If img IsNot Nothing Then
            Dim key As String = String.Format(StringResources.StringLookup.GetString(13686), e.id, img.src)
            If Not m_OriginalSizes.ContainsKey(key) Then
                m_OriginalSizes.Add(key, New Size(img.width, img.height))
            End If
            Dim siz As Size = m_OriginalSizes(key)
            Dim newWidth As Integer
            Dim newHeight As Single
            Select Case eHandle
                Case SnapEdge.Left, SnapEdge.Right
                    ' Width drives height. For an original of 200x100 dragged to 150 wide, the
                    ' ratio is 0.5 and the height is 75. Dragged to 300 wide, clamping gives width
                    ' 200 and height 100.
                    Dim sngRatio As Single = CSng(siz.Height) / CSng(siz.Width)
                    newWidth = p.right - p.left
                    newHeight = sngRatio * newWidth
                    newWidth = Math.Min(newWidth, siz.Width)
                    newHeight = Math.Min(newHeight, siz.Height)
                    p.right = p.left + newWidth
                    p.bottom = p.top + newHeight
                    img.width = newWidth
                    img.height = newHeight
                Case SnapEdge.Top, SnapEdge.Bottom,
                     SnapEdge.TopLeft, SnapEdge.TopRight,
                     SnapEdge.BottomLeft, SnapEdge.BottomRight
                    ' Height drives width here, and the variables swap roles: newWidth holds the
                    ' new height and newHeight the new width. For an original of 200x100 with a
                    ' rectangle 50 tall, the width becomes 100.
                    Dim sngRatio As Single = CSng(siz.Width) / CSng(siz.Height)
                    newWidth = p.bottom - p.top
                    newHeight = sngRatio * newWidth
                    newHeight = Math.Min(newHeight, siz.Width)
                    newWidth = Math.Min(newWidth, siz.Height)
                    p.right = p.left + newHeight
                    p.bottom = p.top + newWidth
                    img.width = newHeight
                    img.height = newWidth
            End Select
        End If
    End Sub

End Class
End Namespace
