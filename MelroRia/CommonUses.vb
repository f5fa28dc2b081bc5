' Gathers small helpers shared across the program: killing processes by name, showing message
' boxes, filtering digits out of text, and unpacking a number into per-bit flags. The nested
' Resizer class makes WinForms layouts scale. Its FindAllControls call first records each
' control's position, size and font as fractions of its parent. Later ResizeAllControls calls
' reapply those fractions to the parent's current size. Both walks recurse through the same
' control tree and match controls only by Name, so the two walks must see the same names.
Option Explicit On
Imports System.Drawing
Public Module CommonUses
    ''' <summary>
    ''' The name is matched the way Process.GetProcessesByName expects, so it is given without the
    ''' ".exe" extension.
    ''' </summary>
    Sub KillProcess(ProcessToKill As String)
        ' The Try wraps the whole loop, so one failed Kill stops the rest of the matching
        ' processes from being killed, and no error is reported.
        Try
            For Each proc As Process In Process.GetProcessesByName(ProcessToKill)
                proc.Kill()
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' This and SendErrorMessage show the same caption and differ only in their icon.
    ''' </summary>
    Sub SendInfoMessage(Message As String)
        MsgBox(Message, MsgBoxStyle.Information, "Something Went Wrong")
    End Sub
    Sub SendErrorMessage(Message As String)
        MsgBox(Message, MsgBoxStyle.Critical, "Something Went Wrong")
    End Sub
    ''' <summary>
    ''' Callers must call FindAllControls once, at the layout taken as the reference, before any
    ''' ResizeAllControls call; otherwise the dictionary is empty and nothing moves.
    ''' </summary>
    Public Class Resizer
        ''' <summary>
        ''' Entries are keyed by control Name only, so two controls that share a name anywhere in
        ''' the tree share one entry.
        ''' </summary>
        Private ctrlDict As New Dictionary(Of String, ControlInfo)
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Recurses depth-first and records every descendant, not only the direct children of
        ''' thisCtrl.
        ''' </summary>
        Public Sub FindAllControls(thisCtrl As Control)
            For Each ctrl As Control In thisCtrl.Controls
                Try
                    If Not IsNothing(ctrl.Parent) Then
                        Dim parentHeight As Integer = ctrl.Parent.Height
                        Dim parentWidth As Integer = ctrl.Parent.Width
                        Dim thisCtrlInfo As ControlInfo
                        thisCtrlInfo.name = ctrl.Name
                        thisCtrlInfo.parentName = ctrl.Parent.Name
                        ' Double division by a zero-sized parent gives Infinity or NaN rather than
                        ' an exception. Example: Top 50 in a parent 200 high gives 0.25.
                        thisCtrlInfo.topOffsetPercent = Convert.ToDouble(ctrl.Top) / Convert.ToDouble(parentHeight)
                        thisCtrlInfo.leftOffsetPercent = Convert.ToDouble(ctrl.Left) / Convert.ToDouble(parentWidth)
                        thisCtrlInfo.heightPercent = Convert.ToDouble(ctrl.Height) / Convert.ToDouble(parentHeight)
                        thisCtrlInfo.widthPercent = Convert.ToDouble(ctrl.Width) / Convert.ToDouble(parentWidth)
                        thisCtrlInfo.originalFontSize = ctrl.Font.Size
                        thisCtrlInfo.originalHeight = ctrl.Height
                        thisCtrlInfo.originalWidth = ctrl.Width
                        ' Add throws on a duplicate name; the Catch below swallows it, so the
                        ' first control recorded under a name wins.
                        ctrlDict.Add(thisCtrlInfo.name, thisCtrlInfo)
                    End If
                Catch ex As Exception
                End Try
                ' The recursion sits outside the Try, so children are still visited when the
                ' parent's entry could not be recorded.
                If ctrl.Controls.Count > 0 Then
                    FindAllControls(ctrl)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Uses the fractions saved by FindAllControls. Example: leftOffsetPercent 0.25 in a parent
        ''' now 400 wide gives Left = Int(100) = 100.
        ''' </summary>
        Public Sub ResizeAllControls(thisCtrl As Control)
            For Each ctrl As Control In thisCtrl.Controls
                Try
                    If Not IsNothing(ctrl.Parent) Then
                        Dim thisParentHeight As Integer = ctrl.Parent.Height
                        Dim thisParentWidth As Integer = ctrl.Parent.Width
                        Dim thiscontrolInfo As ControlInfo
                        Try
                            If ctrlDict.TryGetValue(ctrl.Name, thiscontrolInfo) Then
                                ' Int floors the product, so sizes can shrink by up to one pixel
                                ' against the exact proportion.
                                ctrl.Width = Int(thisParentWidth * thiscontrolInfo.widthPercent)
                                ctrl.Height = Int(thisParentHeight * thiscontrolInfo.heightPercent)
                                ctrl.Top = Int(thisParentHeight * thiscontrolInfo.topOffsetPercent)
                                ctrl.Left = Int(thisParentWidth * thiscontrolInfo.leftOffsetPercent)
                                Dim oldFont As Font = ctrl.Font
                                ' The font scale is the mean of the width and height growth.
                                ' Example: 100×20 becoming 150×30 gives sx = sy = 1.5, so a 10pt
                                ' font becomes 15pt.
                                Dim sx As Single = ctrl.Width / thiscontrolInfo.originalWidth
                                Dim sy As Single = ctrl.Height / thiscontrolInfo.originalHeight
                                Dim fontscale As Single = (sx + sy) / 2
                                ' A zero original size makes the scale infinite, and the resulting
                                ' Font constructor failure is absorbed by the inner Catch, leaving
                                ' the old font.
                                ctrl.Font = New Font(oldFont.FontFamily, thiscontrolInfo.originalFontSize * fontscale, oldFont.Style)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception
                End Try
                If ctrl.Controls.Count > 0 Then
                    ResizeAllControls(ctrl)
                End If
            Next
        End Sub
        Private Structure ControlInfo
            Public name As String
            Public parentName As String
            Public leftOffsetPercent As Double ' left of control as percent of parent control
            Public topOffsetPercent As Double 'top of control as percent of parent control
            Public heightPercent As Double 'height of control as percent of parent control
            Public originalHeight As Integer
            Public originalWidth As Integer
            Public widthPercent As Double 'width of control as percent of parent control
            Public originalFontSize As Single
        End Structure
    End Class

    ''' <summary>
    ''' Keeps only characters that Char.IsDigit accepts, in order. Example: "AB12C3" gives "123".
    ''' </summary>
    Function ReturnDigits(strin As String) As String
        Dim NewString As String = ""
        ' In VB, comparing a string to Nothing with = is also true for an empty string, so both
        ' return "".
        If strin = Nothing Then
            Return NewString
        End If
        Dim characters() As Char = strin.ToCharArray
        For Each chara As Char In characters
            If Char.IsDigit(chara) Then NewString = NewString + chara
        Next
        Return NewString

    End Function

    ''' <summary>
    ''' Maps bit n of Settings to element n for bits 0 to 15. Example: 5 (binary 101) sets elements
    ''' 0 and 2. The array has 17 slots, and element 16 is never set, so it stays False.
    ''' </summary>
    Public Function FunctionNumberToBool(Settings As Long) As Boolean()
        Dim BoolArr(16) As Boolean

        If (Settings And 1) <> 0 Then
            BoolArr(0) = True
        Else
            BoolArr(0) = False
        End If
        ' Masking leaves 0 or the bit value, so dividing by that value gives 0 or 1, and a nonzero
        ' result means the bit is set.
        If (((Settings And 2) / 2) = 0) = False Then
            BoolArr(1) = True
        Else
            BoolArr(1) = False
        End If
        If (((Settings And 4) / 4) = 0) = False Then
            BoolArr(2) = True
        Else
            BoolArr(2) = False
        End If
        If (((Settings And 8) / 8) = 0) = False Then
            BoolArr(3) = True
        Else
            BoolArr(3) = False
        End If
        If (((Settings And 16) / 16) = 0) = False Then
            BoolArr(4) = True
        Else
            BoolArr(4) = False
        End If
        If (((Settings And 32) / 32) = 0) = False Then
            BoolArr(5) = True
        Else
            BoolArr(5) = False
        End If
        If (((Settings And 64) / 64) = 0) = False Then
            BoolArr(6) = True
        Else
            BoolArr(6) = False
        End If
        If (((Settings And 128) / 128) = 0) = False Then
            BoolArr(7) = True
        Else
            BoolArr(7) = False
        End If
        If (((Settings And 256) / 256) = 0) = False Then
            BoolArr(8) = True
        Else
            BoolArr(8) = False
        End If
        If (((Settings And 512) / 512) = 0) = False Then
            BoolArr(9) = True
        Else
            BoolArr(9) = False
        End If
        If (((Settings And 1024) / 1024) = 0) = False Then
            BoolArr(10) = True
        Else
            BoolArr(10) = False
        End If
        If (((Settings And 2048) / 2048) = 0) = False Then
            BoolArr(11) = True
        Else
            BoolArr(11) = False
        End If
        If (((Settings And 4096) / 4096) = 0) = False Then
            BoolArr(12) = True
        Else
            BoolArr(12) = False
        End If
        If (((Settings And 8192) / 8192) = 0) = False Then
            BoolArr(13) = True
        Else
            BoolArr(13) = False
        End If
        If (((Settings And 16384) / 16384) = 0) = False Then
            BoolArr(14) = True
        Else
            BoolArr(14) = False
        End If
        If (((Settings And 32768) / 32768) = 0) = False Then
            BoolArr(15) = True
        Else
            BoolArr(15) = False
        End If
        Return BoolArr
    End Function
End Module
