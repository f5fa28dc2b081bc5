Imports System.IO

''' <summary>
''' An INI file of [Section] headers and Key=Value lines.
''' </summary>
Public Class INI
    Private ReadOnly _Path As String

    Public Sub New(Path As String)
        _Path = Path
    End Sub

    ''' <summary>
    ''' Sets Key in Section, replacing a value that is there; the file and section are made when missing.
    ''' </summary>
    Public Sub WriteString(Section As String, Key As String, Value As String)
        Dim Lines As New List(Of String)
        If File.Exists(_Path) Then Lines.AddRange(File.ReadAllLines(_Path))
        Dim At As Integer = Lines.FindIndex(Function(l) l.Trim.Equals("[" & Section & "]", StringComparison.OrdinalIgnoreCase))
        If At < 0 Then
            Lines.Add("[" & Section & "]")
            Lines.Add(Key & "=" & Value)
        Else
            Dim i As Integer = At + 1
            Do While i < Lines.Count AndAlso Not Lines(i).TrimStart.StartsWith("[")
                If Lines(i).Split("="c)(0).Trim.Equals(Key, StringComparison.OrdinalIgnoreCase) Then Exit Do
                i += 1
            Loop
            If i < Lines.Count AndAlso Not Lines(i).TrimStart.StartsWith("[") Then
                Lines(i) = Key & "=" & Value
            Else
                Lines.Insert(i, Key & "=" & Value)
            End If
        End If
        File.WriteAllLines(_Path, Lines)
    End Sub
End Class
