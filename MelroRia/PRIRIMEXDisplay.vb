' Places WinForms forms on screen. One routine moves a form onto a secondary monitor; another
' centres a form over a parent or over its current screen.
Imports System.Drawing
Public Module PRIRIMEXDisplay
    Sub Display_MoveToSecondaryMonitor(form As Form, Maximise As Boolean)
        ' Picks the first non-primary screen in Screen.AllScreens order; with a single monitor the
        ' form is left untouched.
        Dim secondaryScreen = Screen.AllScreens.FirstOrDefault(Function(x) Not x.Primary)
        If secondaryScreen IsNot Nothing Then
            Dim ptForm As Point = secondaryScreen.Bounds.Location
            ' The form lands 100 pixels right of and below the secondary screen's top-left corner.
            ptForm.Offset(100, 100)
            form.Location = ptForm
            ' The window is maximised only after the move, so it maximises on the secondary
            ' screen.
            If Maximise = True Then
                form.WindowState = FormWindowState.Maximized
            End If
        End If
    End Sub


    ''' <summary>
    ''' With a parent, the form is centred on the parent's client area in screen coordinates;
    ''' without one, it is centred on the working area of the screen holding its current location.
    ''' </summary>
    Sub Display_CenterForm(frm As Form, Optional parent As Form = Nothing)
        ' Get Screen bounds
        Dim bounds As Rectangle
        If parent IsNot Nothing Then
            bounds = parent.RectangleToScreen(parent.ClientRectangle)
        Else
            bounds = Screen.FromPoint(frm.Location).WorkingArea
        End If
        ' Center Top Left in Bounds
        Dim X As Integer = bounds.Left + (bounds.Width - frm.Width) \ 2
        ' Integer division centres the form. Example: bounds Left 0, Width 1920 and a form 800
        ' wide give X = 560.
        Dim Y As Integer = bounds.Top + (bounds.Height - frm.Height) \ 2
        ' Set Top Left
        frm.Location = New Point(X, Y)
    End Sub

End Module
