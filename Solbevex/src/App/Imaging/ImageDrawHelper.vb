' Renders a COM object that exposes a view interface into a managed bitmap, and declares the
' interop layouts and COM interfaces used for that and for other native calls. DrawImage clears
' the bitmap to a colour, borrows its GDI device context, casts the object to IViewObject and asks
' it to draw over the whole bitmap, then gives the context back. The nested classes and structures
' only fix field order and sizes for marshalling, and none keeps state beyond its own fields.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace App.Imaging
    Friend NotInheritable Class ImageDrawHelper

        Public Shared ReadOnly ZeroValue As Integer = 0
        Public Shared ReadOnly OneValue As Integer = 1


        ''' <summary>
        ''' Does nothing for a null image. Any exception is swallowed, leaving the bitmap cleared or
        ''' partly drawn; this includes a failed cast and a failing draw HRESULT turned into an
        ''' exception. Graphics.FromImage throws for indexed-pixel images, so those also end
        ''' silently.
        ''' </summary>
        Public Shared Sub DrawImage(objMetafileEx As Object, img As Image, backColor As Color)

            If img IsNot Nothing Then

                Try

                    Dim grph As Graphics = Graphics.FromImage(img)

                    Dim ptrHDC As IntPtr = IntPtr.Zero
                    ' Left and Top stay zero, so the area starts at the bitmap's corner and spans
                    ' its full pixel size, e.g. a 200 by 100 image gives Width 200 and Height 100.
                    Dim r As New DrawArea With {.Width = img.Width, .Height = img.Height}


                    ' Clear has to run before GetHdc, because GDI+ calls on this Graphics fail
                    ' while its device context is held.
                    grph.Clear(backColor)

                    Try
                        ptrHDC = grph.GetHdc

                        Dim objMetaEx As IViewObject = CType(objMetafileEx, IViewObject)

                        objMetaEx.Draw(1UI, -1, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, ptrHDC, r, IntPtr.Zero, IntPtr.Zero, 0UI)

                    Finally
                        ' The check means a failed GetHdc never leads to releasing a handle that
                        ' was never taken.
                        If ptrHDC <> IntPtr.Zero Then grph.ReleaseHdc(ptrHDC)
                    End Try

                Catch
                End Try

            End If

        End Sub


        <StructLayout(LayoutKind.Sequential)>
        Public Class NativeRect
            Public Left As Integer
            Public Top As Integer
            Public Right As Integer
            Public Bottom As Integer


            Public Sub New()
            End Sub


            Public Sub New(rect As Rectangle)

                Left = rect.X
                Top = rect.Y
                Right = rect.Right
                Bottom = rect.Bottom
            End Sub

            Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer)

                Me.Left = left
                Me.Top = top
                Me.Right = right
                Me.Bottom = bottom
            End Sub


            ''' <summary>
            ''' Turns a position and size into edges: x=10, y=20, width=30, height=40 gives Left=10,
            ''' Top=20, Right=40, Bottom=60.
            ''' </summary>
            Public Shared Function FromLocationAndSize(x As Integer, y As Integer, width As Integer, height As Integer) As NativeRect

                Return New NativeRect(x, y, x + width, y + height)
            End Function


            Public Overrides Function ToString() As String

                Return "Left=" & Left & ", Top=" & Top & ", Right=" & Right & ", Bottom=" & Bottom
            End Function
        End Class


        <StructLayout(LayoutKind.Sequential), ComVisible(True)>
        Friend Class DataHeader
            'declare structure size
            <MarshalAs(UnmanagedType.U4)>
            Public StructSize As Integer
            'structure members
            <MarshalAs(UnmanagedType.I4)>
            Public Flags As Integer
            <MarshalAs(UnmanagedType.I4)>
            Public Reserved1 As Integer
            <MarshalAs(UnmanagedType.I4)>
            Public Reserved2 As Integer
            <MarshalAs(UnmanagedType.I4)>
            Public Reserved3 As Integer

            ' Set size.
            Public Sub New()

                ' Five 4-byte fields in sequential layout make this 20 bytes.
                StructSize = Runtime.InteropServices.Marshal.SizeOf(GetType(DataHeader))
            End Sub
        End Class


        <StructLayout(LayoutKind.Sequential)>
        Friend Class UIntPair
            ''' <summary>
            ''' Both fields are declared Integer but marshalled as unsigned 32-bit values, so a
            ''' negative value crosses as a large unsigned one.
            ''' </summary>
            <MarshalAs(UnmanagedType.U4)>
            Public FirstPart As Integer

            <MarshalAs(UnmanagedType.U4)>
            Public SecondPart As Integer
        End Class


        ''' <summary>
        ''' Specifies the x- and y-coordinate of a point.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Friend Class NativePoint
            Public X As Integer
            Public Y As Integer


            Public Sub New()
            End Sub


            Public Sub New(x As Integer, y As Integer)

                Me.X = x
                Me.Y = y
            End Sub
        End Class


        <StructLayout(LayoutKind.Sequential)>
        Friend NotInheritable Class SixIntBuffer
            ''' <summary>
            ''' The marshaller copies six integers inline, and New Integer(5) creates six elements
            ''' because VB takes the upper bound rather than the count.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Public Values As Integer() = New Integer(5) {}
        End Class


        <Serializable, StructLayout(LayoutKind.Sequential)>
        Friend Structure NativeRecord
            ''' <summary>
            ''' Handle, Owner and Parent are pointer-sized, so the native size of this structure
            ''' differs between 32- and 64-bit processes.
            ''' </summary>
            Public Handle As IntPtr
            Public Flags As Integer
            Public Owner As IntPtr
            Public Parent As IntPtr
            Public Width As Integer
            Public Height As Integer

            Public Depth As Integer

        End Structure


        <ComImport, ComVisible(True), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), Guid("B722BCCB-4E68-101B-A2BC-00AA00404770")>
        Friend Interface IOleCommandTarget
            ''' <summary>
            ''' PreserveSig makes both methods return the raw HRESULT as an Integer instead of
            ''' raising an exception, so callers must check the value.
            ''' </summary>
            <PreserveSig>
            Function QueryStatus(ByRef commandGroup As Guid, ByVal commandCount As Integer, <[In], Out> ByVal commands As UIntPair, <[In], Out> ByVal commandText As IntPtr) As <MarshalAs(UnmanagedType.I4)> Integer

            <PreserveSig>
            Function Exec(ByRef commandGroup As Guid, ByVal commandId As Integer, ByVal commandOptions As Integer, <[In], MarshalAs(UnmanagedType.LPArray)> ByVal input As Object(), <Out, MarshalAs(UnmanagedType.LPArray)> ByVal output As Object()) As <MarshalAs(UnmanagedType.I4)> Integer
        End Interface


        ''' <summary>
        ''' Represents a rectangle with left, top, width, and height values.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=4)>
        Public Structure DrawArea

            ''' <summary>
            ''' Pack 4 with four Integer fields gives a 16-byte block with no padding, and Draw
            ''' receives it ByRef as a pointer.
            ''' </summary>
            Public Left As Integer
            Public Top As Integer
            Public Width As Integer
            Public Height As Integer
        End Structure


        <ComImportAttribute()>
        <GuidAttribute("0000010D-0000-0000-C000-000000000046")>
        <InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)>
        Public Interface IViewObject

            ''' <summary>
            ''' Draw is the only member declared, so it takes the first slot after IUnknown. Without
            ''' PreserveSig, a failing HRESULT becomes an exception.
            ''' </summary>
            Sub Draw(ByVal drawAspect As UInteger, ByVal index As Integer, ByVal aspect As IntPtr, ByVal targetDevice As IntPtr, ByVal targetDC As IntPtr, ByVal drawDC As IntPtr, ByRef bounds As DrawArea, ByVal windowBounds As IntPtr, ByVal continueCallback As IntPtr, ByVal continueValue As UInteger)

        End Interface

    End Class
End Namespace
