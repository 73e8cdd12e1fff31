' Extends the WinForms browser control to watch key and other window messages and to supply its
' own site. Key-down messages record which of four keys was pressed and may blank the key code
' before the base class sees it. Several messages record the cursor position in client
' coordinates, and both values are kept for other code through the protected accessors. The site
' answers edit-host service queries with one image snap handler, and GetWindowEvent reads the
' current DOM event object.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Security.Permissions
Imports System.Windows.Forms

Namespace Browsing
    <DesignTimeVisible(False)>
    Friend Class ExtendedWebBrowser
        Inherits WebBrowser

        Private pressedKeyValue As String
        Private cursorPositionValue As Point

        Protected Friend Function GetPressedKey() As String
            Return pressedKeyValue
        End Function

        Protected Friend Sub SetPressedKey(value As String)
            pressedKeyValue = value
        End Sub

        Protected Friend Function GetCursorPosition() As Point
            Return cursorPositionValue
        End Function

        Protected Friend Sub SetCursorPosition(value As Point)
            cursorPositionValue = value
        End Sub

        <SecurityCritical>
        <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)>
        Friend Function GetWindowEvent() As Object
            Try
                ' Any failure ends in the Catch and yields Nothing, for example when no document
                ' is loaded or the window does not support the cast.
                Return DirectCast(Document.Window.DomWindow, Solbevex.mshtml.IHTMLWindow2). _
                       [event]

            Catch
                Return Nothing
            End Try
        End Function

        <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
        Public Overrides Function PreProcessMessage(ByRef msg As System.Windows.Forms.Message) As Boolean

            Try
                If msg.Msg = &H104 OrElse msg.Msg = &H100 Then    'WM_SYSKEYDOWN/WM_KEYDOWN

                    ' WParam carries the virtual key code, which maps directly onto the Keys
                    ' enumeration.
                    Dim key As Keys = CType(CInt(msg.WParam), Keys)

                    If key = Keys.OemMinus OrElse key = Keys.Oemplus OrElse key = Keys.O OrElse key = Keys.P Then

                        ' The key is stored as its numeric code in text form, so P gives "80" and
                        ' O gives "79".
                        SetPressedKey(CStr(CInt(key)))

                        If App.Settings.NativeMethods.IsControlKeyDown() = True AndAlso App.Settings.NativeMethods.IsAltKeyDown() = False Then
                            ' With Ctrl held and Alt not, the key code is zeroed, so the base
                            ' class processes no real key. The stored code still records which key
                            ' it was.
                            msg.WParam = System.IntPtr.Zero
                        End If

                    Else
                        ' Any other key down clears the stored key, so the stored value only
                        ' reflects the latest key down.
                        SetPressedKey(Nothing)
                    End If
                End If
            Catch
            End Try

            ' Runs even if the inspection above fails, since the Catch only swallows errors from
            ' that inspection.
            Return MyBase.PreProcessMessage(msg)
        End Function

        <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
        Protected Overrides Sub WndProc(ByRef m As Message)

            Try
                Select Case m.Msg
                    Case &H100, &H101
                        ' Converts the screen cursor position to this control's client area. Both
                        ' branches record it as the message arrives, before the base class handles
                        ' it.
                        SetCursorPosition(PointToClient(Cursor.Position))

                    Case &H21
                        SetCursorPosition(PointToClient(Cursor.Position))
                End Select
            Catch
            End Try

            MyBase.WndProc(m)
        End Sub

        Protected Overrides Function CreateWebBrowserSiteBase() As WebBrowserSiteBase
            Return New EditHostSite(Me)
        End Function

        ''' <summary>
        ''' The browser's site. When the engine asks it for its edit host, it hands over one image
        ''' snap handler, so a resized image keeps its proportions.
        ''' </summary>
        Protected Class EditHostSite
            Inherits WebBrowserSite
            Implements App.Settings.NativeMethods.IServiceProvider

            ''' <summary>
            ''' One handler per site, and every matching query wraps this same instance.
            ''' </summary>
            Private ReadOnly _snapHandler As New ImageSnapping.ImageSnapHandler()

            Public Sub New(ByVal host As ExtendedWebBrowser)
                MyBase.New(host)
            End Sub

            ''' <summary>
            ''' The service and the interface asked for are both the edit host's; any other gives
            ''' E_NOINTERFACE.
            ''' </summary>
            Private Function QueryService(ByRef service As Guid, ByRef riid As Guid, ByRef handle As IntPtr) As Integer Implements App.Settings.NativeMethods.IServiceProvider.QueryService
                Dim editHost As Guid = GetType(Solbevex.mshtml.IHTMLEditHost).GUID
                If service = editHost AndAlso riid = editHost Then
                    ' GetComInterfaceForObject returns a pointer with a reference already added,
                    ' which the caller then owns.
                    handle = Marshal.GetComInterfaceForObject(_snapHandler, GetType(Solbevex.mshtml.IHTMLEditHost))
                    Return 0
                End If
                ' The out handle is zeroed on refusal, so the caller never reads a stale pointer.
                handle = IntPtr.Zero
                Return &H80004002
            End Function
        End Class
    End Class
End Namespace
