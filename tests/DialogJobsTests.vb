Imports System.Reflection
Imports FenteTia

' Form1's marker menu (S7) and competitor editor (S10), on the X2 stand-in playing
' stubs/MylapsSDK/sample-scenario.txt; the stand-in prints each CAN message it is sent.
<Collection("Application data folder")>
Public Class DialogJobsTests
    Implements IDisposable
    Private ReadOnly AppData As String = OwnAppData.Use()
    Private ReadOnly Out As TextWriter = Console.Out
    Private ReadOnly Printed As New StringWriter
    Private ReadOnly Main As Form1
    Private ReadOnly Watches As New List(Of Timer)

    Public Sub New()
        Dim Folder As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(Folder, "stubs", "MylapsSDK", "sample-scenario.txt"))
            Folder = Path.GetDirectoryName(Folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Environment.SetEnvironmentVariable("X2_SCENARIO", Path.Combine(Folder, "stubs", "MylapsSDK", "sample-scenario.txt"))
        Console.SetOut(TextWriter.Synchronized(Printed))
        Dim Registration As RegPlug = OwnAppData.NewRegistration()
        Main = New Form1 With {.Registration = Registration, .ErrorLog = Registration.ErrorLog}
        Main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Watches.ForEach(Sub(t) t.Dispose())
        ' The run loop's end unsubscribes the shared event data, so the next test waits for it.
        If Main.X2Master.IsConnected Then
            Main.X2Master.Connect("0.0.0.0", "", "")
            FormDriver.WaitFor(Function() Output().Contains("The client stopped receiving streaming data"))
        End If
        FormDriver.CloseAll()
        Console.SetOut(Out)
        Directory.Delete(AppData, True)
    End Sub

    Private Function Output() As String
        SyncLock Printed
            Return Printed.ToString()
        End SyncLock
    End Function

    Private Sub Connect()
        Main.X2ServerIP.Text = "127.0.0.1"
        Main.X2ServerUsername.Text = "admin"
        Main.X2ServerPassword.Text = "x2pass"
        Main.ConnectToX2BTN.PerformClick()
        Assert.True(FormDriver.WaitFor(Function() Main.X2Status.Text = "X2 Server is Connected"), Main.X2Status.Text)
    End Sub

    ' Right-clicks car 1001's marker once its first fix has placed it, and returns the menu shown.
    Private Function MarkerMenu() As ContextMenuStrip
        Dim Car As GMap.NET.WindowsForms.GMapMarker = Nothing
        Assert.True(FormDriver.WaitFor(Function()
                                           Car = Main.GMap1.Overlays.SelectMany(Function(o) o.Markers).FirstOrDefault(Function(m) "1001".Equals(m.Tag?.ToString))
                                           Return Car IsNot Nothing
                                       End Function), Output())
        Main.GMap1.Position = Car.Position
        Dim Click As MethodInfo = GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        Click.Invoke(Main.GMap1, {New MouseEventArgs(MouseButtons.Right, 1, Main.GMap1.Width \ 2, Main.GMap1.Height \ 2, 0)})
        ' Mono gives the shown menu the keyboard.
        Return TryCast(GetType(Application).GetProperty("KeyboardCapture", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), ContextMenuStrip)
    End Function

    ' Mono shows a message box as a form of its own: answers the next one with the button named
    ' Answer and adds its caption to Shown.
    Private Sub OnMessageBox(Answer As String, Shown As List(Of String))
        Dim Tick As New Timer With {.Interval = 50}
        Watches.Add(Tick)
        AddHandler Tick.Tick, Sub()
                                  Dim Box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm" AndAlso f.Visible)
                                  If Box Is Nothing Then Return
                                  Tick.Stop()
                                  Shown.Add(Box.Text)
                                  Box.Controls.OfType(Of Button).First(Function(b) b.Text = Answer).PerformClick()
                              End Sub
        Tick.Start()
    End Sub

    <Fact>
    Public Sub MarkerMenuSendsACustomFlagToTheCar()
        Connect()
        Dim Menu As ContextMenuStrip = MarkerMenu()
        Dim Shown As New List(Of String)
        OnMessageBox("OK", Shown)
        FormDriver.OnOpen(Of SendSingleFlag)(Sub(Dialog) Dialog.BlueFlagBTN.PerformClick())
        Menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "Send Custom Flag").PerformClick()
        Assert.Null(FormDriver.Failure)
        Assert.True(FormDriver.WaitFor(Function() Output().Contains("CAN 336 to 1001: flag Blue,")), Output())
        Assert.Empty(Shown)
    End Sub

    <Fact>
    Public Sub MarkerMenuSendsACANMessageToTheCar()
        Connect()
        Dim Menu As ContextMenuStrip = MarkerMenu()
        Dim Transponder As String = Nothing
        Dim Shown As New List(Of String)
        OnMessageBox("OK", Shown)
        FormDriver.OnOpen(Of CANMessage)(Sub(Dialog)
                                             Transponder = Dialog.TransponderTB.Text
                                             Dialog.HexIDTB.Text = "1A0"
                                             Dialog.DataTB1.Text = "A5"
                                             Dialog.DataTB8.Text = "1"
                                             Dialog.SendBTN.PerformClick()
                                         End Sub)
        Menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "Send CAN Message").PerformClick()
        Assert.Null(FormDriver.Failure)
        Assert.Equal("1001", Transponder)
        Assert.Empty(Shown)
        Assert.Contains("CAN 416 to 1001: rtr False, data A5 00 00 00 00 00 00 01, expires 120, priority 2", Output())
    End Sub

    <Fact>
    Public Sub CANMessageRejectsBadTransponderDataAndID()
        Connect()
        Dim Menu As ContextMenuStrip = MarkerMenu()
        Dim Shown As New List(Of String)
        FormDriver.OnOpen(Of CANMessage)(Sub(Dialog)
                                             For Each Bad In New Action() {Sub() Dialog.TransponderTB.Text = "10a1", Sub() Dialog.DataTB3.Text = "1G", Sub() Dialog.DataTB4.Text = "100", Sub() Dialog.HexIDTB.Text = "10000", Sub() Dialog.HexIDTB.Text = ""}
                                                 Dialog.TransponderTB.Text = "1001"
                                                 Dialog.HexIDTB.Text = "7FF"
                                                 Dialog.DataTB3.Text = "00"
                                                 Dialog.DataTB4.Text = "00"
                                                 Bad()
                                                 OnMessageBox("OK", Shown)
                                                 Dialog.SendBTN.PerformClick()
                                             Next
                                         End Sub)
        Menu.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = "Send CAN Message").PerformClick()
        Assert.Null(FormDriver.Failure)
        Assert.Equal(5, Shown.Count)
        Assert.DoesNotContain("CAN 2047", Output())
    End Sub

    <Fact>
    Public Sub CompetitorEditorListsSearchesFiltersInsertsEditsAndDeletesThroughX2()
        Connect()
        Dim Rows As New List(Of String)
        Dim Shown As New List(Of String)
        FormDriver.OnOpen(Of CompetitorEditor)(
            Sub(Editor)
                Dim Names = Function() Editor.CompetitorListLB.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(3).Text).OrderBy(Function(n) n).ToList()
                Rows.Add(String.Join(" ", Names()))
                Editor.SearchTB.Text = "RAY"
                Rows.Add(String.Join(" ", Names()))
                Editor.SearchTB.Text = ""
                Editor.ClassesLB.Items.Cast(Of ListViewItem).First(Function(c) c.Text = "GT").Selected = True
                Rows.Add(String.Join(" ", Names()))
                Editor.ClassesLB.SelectedItems.Clear()

                FormDriver.OnOpen(Of EditCompetitor)(Sub(Edit)
                                                         Edit.NumberTB.Text = "33"
                                                         Edit.ClassCB.Text = "Touring"
                                                         Edit.FirstNameTB.Text = "Dee"
                                                         Edit.LastNameTB.Text = "Kay"
                                                         Edit.RacelinkTB.Text = "1004"
                                                         Edit.NextBTN.PerformClick()
                                                         Assert.Equal("", Edit.LastNameTB.Text)
                                                         Edit.NumberTB.Text = "44"
                                                         Edit.LastNameTB.Text = "Moe"
                                                         Edit.SaveBTN.PerformClick()
                                                     End Sub)
                Editor.InsertCompBTN.PerformClick()
                Assert.Null(FormDriver.Failure)
                Assert.True(FormDriver.WaitFor(Function() Editor.CompetitorListLB.Items.Count = 5))

                Editor.CompetitorListLB.Items.Cast(Of ListViewItem).First(Function(r) r.SubItems(3).Text = "Ray").Selected = True
                FormDriver.OnOpen(Of EditCompetitor)(Sub(Edit)
                                                         Assert.Equal("Bob", Edit.FirstNameTB.Text)
                                                         Assert.Equal("1002", Edit.RacelinkTB.Text)
                                                         Assert.False(Edit.GUIDTB.Enabled)
                                                         Edit.LastNameTB.Text = "Roy"
                                                         Edit.SaveBTN.PerformClick()
                                                     End Sub)
                Editor.EditCompBTN.PerformClick()
                Assert.Null(FormDriver.Failure)
                Assert.True(FormDriver.WaitFor(Function() Names().Contains("Roy")))

                Editor.CompetitorListLB.Items.Cast(Of ListViewItem).First(Function(r) r.SubItems(3).Text = "Fox").Selected = True
                OnMessageBox("Yes", Shown)
                Editor.DeleteCompBTN.PerformClick()
                Assert.True(FormDriver.WaitFor(Function() Editor.CompetitorListLB.Items.Count = 4))
                Rows.Add(String.Join(" ", Names()))
            End Sub)
        Main.CompetitorEditorToolStripMenuItem.PerformClick()
        Assert.Null(FormDriver.Failure)
        Assert.Equal({"Fox Lee Ray", "Ray", "Fox Lee", "Kay Lee Moe Roy"}, Rows)
        Assert.Equal({"Delete Driver"}, Shown)
        Dim Held = Main.X2Master.GetCompetitors().Select(Function(c) c.FirstName & " " & c.LastName & " " & c.Number & " " & c.RfTransponder)
        Assert.Equal({" Moe 44 4294967295", "Ann Lee 7 1001", "Bob Roy 12 1002", "Dee Kay 33 1004"}, Held.OrderBy(Function(c) c, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub CompetitorEditorIsRefusedWithoutAnX2Connection()
        Dim Shown As New List(Of String)
        OnMessageBox("OK", Shown)
        Main.CompetitorEditorToolStripMenuItem.PerformClick()
        Assert.Equal(1, Shown.Count)
        Assert.Null(FormDriver.OpenForm(Of CompetitorEditor)())
    End Sub
End Class
