' Draws 100×100 badge bitmaps. Each badge is a coloured outer disc with a 30-pixel inner disc and
' a bold number centred on top. One overload instead scales a supplied image to 80×80 and writes
' the number over it. All colour randomness comes from one shared Random, and callers own the
' returned Bitmap.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing

Public Module RacerCircles
    ''' <summary>
    ''' A single Random avoids repeated colours from instances created in quick succession.
    ''' </summary>
    Private rnd As New Random
    Public Function RandColour() As Color
        ' Next(255) returns 0 to 254, so full intensity 255 never occurs.
        Return Color.FromArgb(rnd.Next(255), rnd.Next(255), rnd.Next(255))
    End Function
    Public Function RandBrush() As SolidBrush
        Return New SolidBrush(Color.FromArgb(rnd.Next(255), rnd.Next(255), rnd.Next(255)))
    End Function
    Public Function UpdateRacerCircle(FlagColour As Color, Number As String, OldCircle As Color) As Bitmap
        Dim PenCol As Pen = New Pen(Color.FromArgb(rnd.Next(30, 255), rnd.Next(30, 255), rnd.Next(30, 255)), 2)
        Dim bmp As New Bitmap(100, 100)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim FlagBrush As New SolidBrush(FlagColour)
        Dim NumberBrush As New SolidBrush(Color.Black)
        Dim OldCircleBrush As SolidBrush = New SolidBrush(OldCircle)
        ' The outer disc spans 25 to 75 and the inner disc 35 to 65, so the inner disc sits
        ' centred in the outer one.
        g.FillEllipse(OldCircleBrush, 25, 25, 50, 50)
        g.FillEllipse(FlagBrush, 35, 35, 30, 30)

        Dim SpecNumFont As Font = New Font("Arial", 20, FontStyle.Bold)
        Dim format = New StringFormat()
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center

        Dim SpecNumstr As String = Number.ToString
        ' With centre alignment, the point (50, 50) is the middle of the text, not its top-left
        ' corner.
        g.DrawString(SpecNumstr, SpecNumFont, NumberBrush, New Point(50, 50), format)
        g.Dispose()
        PenCol.Dispose()
        FlagBrush.Dispose()
        NumberBrush.Dispose()
        OldCircleBrush.Dispose()
        SpecNumFont.Dispose()
        Return bmp
    End Function

    Public Function CreateRacerCircle(CenterColour As String, Number As String, Optional ShowOnlyRegNumber As Boolean = False) As Bitmap
        Dim FlagCol As Color = Color.Red

        ' Only the exact string "True" gives a green centre; any other value, "true" included,
        ' gives red.
        If CenterColour = "True" Then
            FlagCol = Color.Green
        End If
        Dim PenCol As Pen = New Pen(Color.FromArgb(rnd.Next(30, 255), rnd.Next(30, 255), rnd.Next(30, 255)), 2)
        Dim FlagBrush As New SolidBrush(FlagCol)
        Dim NumberBrush As New SolidBrush(Color.Black)
        Dim bmp As New Bitmap(100, 100)
        Dim g As Graphics = Graphics.FromImage(bmp)
        ' The outer colour is random, so each call draws a differently coloured ring.
        Dim CircleBrush As SolidBrush = RandBrush()
        g.FillEllipse(CircleBrush, 25, 25, 50, 50)
        g.FillEllipse(FlagBrush, 35, 35, 30, 30)

        Dim SpecNumFont As Font = New Font("Arial", 20, FontStyle.Bold)
        Dim format = New StringFormat()
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        Dim SpecNumstr As String = Number.ToString
        ' With ShowOnlyRegNumber, non-digits are removed. Example: "R12" draws "12".
        If ShowOnlyRegNumber Then SpecNumstr = ReturnDigits(Number.ToString)
        g.DrawString(SpecNumstr, SpecNumFont, NumberBrush, New Point(50, 50), format)
        g.Dispose()
        PenCol.Dispose()
        CircleBrush.Dispose()
        FlagBrush.Dispose()
        NumberBrush.Dispose()
        SpecNumFont.Dispose()
        Return bmp
    End Function
    ''' <summary>
    ''' The image is scaled to 80×80 and its centre is (40, 40). Non-digits are always stripped
    ''' here, whatever ShowOnlyRegNumber holds.
    ''' </summary>
    Public Function CreateRacerCircle(image As Image, Number As String, Optional ShowOnlyRegNumber As Boolean = False) As Bitmap
        Dim bmp As New Bitmap(image, 80, 80)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim NumberBrush As New SolidBrush(Color.Black)

        Dim SpecNumFont As Font = New Font("Arial", 20, FontStyle.Bold)
        Dim format = New StringFormat()
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        Dim mynum As String = ReturnDigits(Number.ToString)
        g.DrawString(mynum, SpecNumFont, NumberBrush, New Point(40, 40), format)
        g.Dispose()
        NumberBrush.Dispose()
        SpecNumFont.Dispose()

        Return bmp
    End Function

End Module
