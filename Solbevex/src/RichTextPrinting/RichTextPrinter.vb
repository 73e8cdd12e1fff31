Imports System.Runtime.InteropServices
Imports App.Settings

Namespace RichTextPrinting
''' <summary>
''' Prints a RichTextBox page by page by driving EM_FORMATRANGE from PrintDocument events. It also
''' sets character effects, face and size on the current selection with EM_SETCHARFORMAT.
''' </summary>
Class RichTextPrinter
    Dim _richTextBox As RichTextBox
    Private WithEvents oPrintDoc As Printing.PrintDocument
    ''' <summary>
    ''' Index of the first character not yet printed. It is reset on BeginPrint and advanced by each
    ''' PrintPage.
    ''' </summary>
    Dim _printPosition As Int32
    Public Sub New(ByVal rtb As RichTextBox)
        oPrintDoc = New Printing.PrintDocument
        _richTextBox = rtb
    End Sub
    ''' <summary>
    ''' Prints only when the user answers OK. The document is disposed whatever the answer, so each
    ''' instance supports one dialog.
    ''' </summary>
    Public Sub ShowPrintDialog()
        Dim dlgPrint As New PrintDialog
        dlgPrint.AllowSomePages = True
        dlgPrint.ShowHelp = True
        dlgPrint.Document = oPrintDoc
        Dim result As DialogResult = dlgPrint.ShowDialog()
        If (result = DialogResult.OK) Then
            Print(oPrintDoc)
        End If
        oPrintDoc.Dispose()
        oPrintDoc = Nothing
    End Sub
    Public Sub Print(ByVal PrintDoc As Printing.PrintDocument)
        Try
            ' Printing errors are caught and written to Trace, so callers see no exception.
            PrintDoc.Print()
        Catch ex As Exception
            Trace.WriteLine(ex.Message)
        End Try
    End Sub
    Private Sub PrintDoc_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles oPrintDoc.BeginPrint
        _printPosition = 0
    End Sub
    Private Sub PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles oPrintDoc.PrintPage
        ' FormatRange returns the index after the last character that fit. For example, with 5000
        ' characters where the first page holds 2100, it returns 2100; the next page starts there,
        ' and pages continue until the index reaches TextLength.
        _printPosition = FormatRange(False, e, _printPosition, _richTextBox.TextLength)
        If _printPosition < _richTextBox.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub
    Private Sub PrintDoc_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles oPrintDoc.EndPrint
        ' Sending EM_FORMATRANGE with a null lParam makes the control release the formatting data
        ' it cached during printing.
        ResetFormatCache()
    End Sub
    Public Function FormatRange(ByVal measureOnly As Boolean, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal charFrom As Int32, ByVal charTo As Int32) As Int32
        Dim cr As New CharRange
        cr.Start = charFrom
        cr.End = charTo
        Dim marginRect As NativeRect
        ' MarginBounds and PageBounds are in hundredths of an inch, and EM_FORMATRANGE wants
        ' twips. Multiplying by 14.4 converts them: 100 (one inch) becomes 1440.
        marginRect.Top = HundredthInchTwipsToPixels(e.MarginBounds.Top)
        marginRect.Bottom = HundredthInchTwipsToPixels(e.MarginBounds.Bottom)
        marginRect.Left = HundredthInchTwipsToPixels(e.MarginBounds.Left)
        marginRect.Right = HundredthInchTwipsToPixels(e.MarginBounds.Right)
        Dim pageRect As NativeRect
        pageRect.Top = HundredthInchTwipsToPixels(e.PageBounds.Top)
        pageRect.Bottom = HundredthInchTwipsToPixels(e.PageBounds.Bottom)
        pageRect.Left = HundredthInchTwipsToPixels(e.PageBounds.Left)
        pageRect.Right = HundredthInchTwipsToPixels(e.PageBounds.Right)
        Dim hdc As IntPtr
        ' The same device context serves as both render and target device. It must be released
        ' before returning, because the Graphics object cannot be used while the handle is held.
        hdc = e.Graphics.GetHdc
        Dim fmtRng As New FormatRangeInfo
        fmtRng.CharRange = cr
        fmtRng.Hdc = hdc
        fmtRng.HdcTarget = hdc
        fmtRng.MarginRect = marginRect
        fmtRng.PageRect = pageRect
        ' A nonzero wParam renders the text, while zero only measures how much fits.
        Dim mOnly As Int32 = If(measureOnly, 0, 1)
        ' SendMessage takes a pointer, so the structure is copied into unmanaged memory and freed
        ' as soon as the call returns.
        Dim lParam As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(fmtRng))
        Marshal.StructureToPtr(fmtRng, lParam, False)
        Dim res As Int32 = CInt(NativeMethods.SendMessage(_richTextBox.Handle, EM_FORMATRANGE, mOnly, lParam))
        Marshal.FreeCoTaskMem(lParam)
        e.Graphics.ReleaseHdc(hdc)
        Return res
    End Function
    Private Function HundredthInchTwipsToPixels(ByVal twips As Int32) As Int32
        ' CType rounds to the nearest integer, so 1.5 hundredths (21.6 twips) becomes 22.
        Return CType(twips * 14.4, Int32)
    End Function
    Public Sub ResetFormatCache()
        Dim lParam As New IntPtr(0)
        NativeMethods.SendMessage(_richTextBox.Handle, EM_FORMATRANGE, 0, lParam)
    End Sub
    ''' <summary>
    ''' The fields must stay in this order, because StructureToPtr lays them out sequentially and
    ''' the control reads them by position.
    ''' </summary>
    Private Structure FormatRangeInfo
        Public Hdc As IntPtr
        Public HdcTarget As IntPtr
        Public MarginRect As NativeRect
        Public PageRect As NativeRect
        Public CharRange As CharRange
    End Structure
    Private Structure CharRange
        Public Start As Int32
        Public [End] As Int32
    End Structure
    Private Structure NativeRect
        Public Left As Int32
        Public Top As Int32
        Public Right As Int32
        Public Bottom As Int32
    End Structure
    Private Const WM_USER As Int32 = &H400
    Private Const SCF_SELECTION As Int32 = &H1
    Private Const EM_FORMATRANGE As Int32 = WM_USER + 57
    ''' <summary>
    ''' At most 31 characters are copied, so the 32-character buffer always ends in a zero. Only the
    ''' face mask is set, so other character attributes are left unchanged.
    ''' </summary>
    Public Shared Function SetFontFace(ByVal rtb As RichTextBox, ByVal fontName As String) As Boolean
        Dim cf As New CharFormat
        cf.Size = Marshal.SizeOf(cf)
        cf.FaceName = New Char(31) {}
        cf.Mask = CFM_FACE
        fontName.CopyTo(0, cf.FaceName, 0, Math.Min(LF_FACESIZE - 1, fontName.Length))
        Dim wpar As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(cf))
        Marshal.StructureToPtr(cf, wpar, False)
        Dim res As IntPtr = NativeMethods.SendMessage(rtb.Handle, EM_SETCHARFORMAT, SCF_SELECTION, wpar)
        Marshal.FreeCoTaskMem(wpar)
        ' The control answers nonzero when the format was set.
        Return (CType(res, Int32) <> 0)
    End Function
    ''' <summary>
    ''' ptSize * 20 turns points into twips, so 12 becomes 240. The value is stored in the fourth
    ''' field, which the CFM_SIZE mask marks as the one to apply.
    ''' </summary>
    Public Shared Function SetStartIndent(ByVal rtb As RichTextBox, ByVal ptSize As Int32) As Boolean
        Dim cf As New CharFormat
        cf.Size = Marshal.SizeOf(cf)
        cf.Mask = CFM_SIZE
        cf.StartIndent = ptSize * 20
        Dim wpar As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(cf))
        Marshal.StructureToPtr(cf, wpar, False)
        Dim res As IntPtr = NativeMethods.SendMessage(rtb.Handle, EM_SETCHARFORMAT, SCF_SELECTION, wpar)
        Marshal.FreeCoTaskMem(wpar)
        ' The control answers nonzero when the format was set.
        Return (CType(res, Int32) <> 0)
    End Function
    ''' <summary>
    ''' The mask chooses which effect to change, and the effects bit turns it on, or off when it is
    ''' 0. SetItalic and SetUnderline follow the same pattern.
    ''' </summary>
    Public Function SetBold(ByVal bold As Boolean) As Boolean
        Return SetInlineFormating(CFM_BOLD, If(bold, CFE_BOLD, 0))
    End Function
    Public Function SetItalic(ByVal italic As Boolean) As Boolean
        Return SetInlineFormating(CFM_ITALIC, If(italic, CFE_ITALIC, 0))
    End Function
    Public Function SetUnderline(ByVal sel As Boolean) As Boolean
        Return SetInlineFormating(CFM_UNDERLINE, If(sel, CFE_UNDERLINE, 0))
    End Function
    ''' <summary>
    ''' The shared path for the three toggles. It acts on the current selection of the box given to
    ''' the constructor and returns whether the control accepted the format.
    ''' </summary>
    Private Function SetInlineFormating(ByVal mask As UInt32, ByVal effect As UInt32) As Boolean
        Dim cf As New CharFormat
        cf.Size = Marshal.SizeOf(cf)
        cf.Mask = mask
        cf.Effects = effect
        Dim wpar As IntPtr = Marshal.AllocCoTaskMem(Marshal.SizeOf(cf))
        Marshal.StructureToPtr(cf, wpar, False)
        Dim res As IntPtr = NativeMethods.SendMessage(_richTextBox.Handle, EM_SETCHARFORMAT, SCF_SELECTION, wpar)
        Marshal.FreeCoTaskMem(wpar)
        Return (CInt(res) <> 0)
    End Function
    Private Const EM_SETCHARFORMAT As Int32 = WM_USER + 68
    Private Const CFE_BOLD As UInt32 = &H1
    Private Const CFE_ITALIC As UInt32 = &H2
    Private Const CFE_UNDERLINE As UInt32 = &H4
    Private Const CFM_BOLD As UInt32 = &H1
    Private Const CFM_ITALIC As UInt32 = &H2
    Private Const CFM_UNDERLINE As UInt32 = &H4
    Private Const CFM_SIZE As UInt32 = &H80000000UI
    Private Const CFM_FACE As UInt32 = &H20000000UI
    Private Const LF_FACESIZE As Int32 = 32
    ''' <summary>
    ''' Size must hold the marshalled byte count, not the managed size, because the control uses it
    ''' to recognise the structure.
    ''' </summary>
    Private Structure CharFormat
        Public Size As Int32
        Public Mask As UInt32
        Public Effects As UInt32
        Public StartIndent As Int32
        Public ReservedA As Int32
        Public ReservedB As Int32
        Public Charset As Byte
        Public PitchAndFamily As Byte
        ''' <summary>
        ''' FaceName must be exactly LF_FACESIZE characters before marshalling, which is why
        ''' SetFontFace allocates New Char(31).
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=LF_FACESIZE)> _
        Public FaceName As Char()
    End Structure
End Class
End Namespace
