Imports System.Drawing

''' <summary>Window helpers shared by the forms (no user32 calls, so they also run under Mono).</summary>
Public Module CommonFunctions

    ''' <summary>The last key pressed in a grid, kept by the form's KeyDown handler.</summary>
    Public KeyPressKeyCode As Keys

    ''' <summary>True when Shift was not held with that key.</summary>
    Public notShift As Boolean

    ''' <summary>Places the form centred over the SolidWorks frame window, or on the screen when there is none.</summary>
    Public Sub SetDialogPosition(ByVal form As Form, ByVal app As SldWorks, ByVal b1 As Boolean, ByVal b2 As Boolean)
        If form Is Nothing Then Exit Sub
        Dim frame As Control = Nothing
        Try
            If app IsNot Nothing Then frame = Control.FromHandle(New IntPtr(CInt(app.Frame.GetHWnd)))
        Catch
            frame = Nothing
        End Try
        Dim area As Rectangle
        If frame IsNot Nothing Then
            area = frame.RectangleToScreen(frame.ClientRectangle)
        Else
            area = Screen.FromControl(form).WorkingArea
        End If
        form.StartPosition = FormStartPosition.Manual
        form.Location = New Point(area.Left + (area.Width - form.Width) \ 2, area.Top + (area.Height - form.Height) \ 2)
    End Sub

    ''' <summary>Brings the window with that handle to the front; a handle that is not a window is ignored.</summary>
    Public Sub SetForegroundWindow(ByVal hwnd As Integer)
        Try
            Dim c As Control = Control.FromHandle(New IntPtr(hwnd))
            If c Is Nothing Then Exit Sub
            Dim f As Form = If(TypeOf c Is Form, CType(c, Form), c.FindForm())
            If f IsNot Nothing Then f.Activate()
        Catch
        End Try
    End Sub

End Module

''' <summary>The SolidWorks frame window as an owner for forms.</summary>
Public Class SolidWorksWindow
    Implements IWin32Window

    Private ReadOnly hwnd As IntPtr

    Public Sub New(ByVal hwnd As Integer)
        Me.hwnd = New IntPtr(hwnd)
    End Sub

    Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
        Get
            Return hwnd
        End Get
    End Property

End Class
