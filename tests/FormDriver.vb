Imports System.Threading

' Drives the program's forms from a test as a user would: pumps the message loop while waiting,
' and acts on a dialog once it opens.
Friend Module FormDriver
    Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Double = 5) As Boolean
        Dim Until As Date = Date.Now.AddSeconds(Seconds)
        Do
            Application.DoEvents()
            If Condition() Then Return True
            Thread.Sleep(20)
        Loop While Date.Now < Until
        Return False
    End Function

    Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault()
    End Function

    ' Acts on the first T to open while a dialog's own message loop runs; then closes it unless
    ' the act did. What the act throws is handed back by Failure.
    Public Failure As Exception
    Sub OnOpen(Of T As Form)(Act As Action(Of T))
        Failure = Nothing
        Dim Tick As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler Tick.Tick, Sub()
                                  Dim Dialog As T = OpenForm(Of T)()
                                  If Dialog Is Nothing OrElse Not Dialog.Visible Then Return
                                  Tick.Stop()
                                  Try
                                      Act(Dialog)
                                  Catch ex As Exception
                                      Failure = ex
                                  End Try
                                  If Not Dialog.IsDisposed AndAlso Dialog.Visible Then Dialog.Close()
                              End Sub
        Tick.Start()
    End Sub

    Sub CloseAll()
        For Each Open As Form In Application.OpenForms.Cast(Of Form).ToList()
            Open.Close()
        Next
    End Sub
End Module
