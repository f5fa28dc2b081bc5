Imports FenteTia

' Form1's marker menu and competitor editor on the X2 stand-in playing
' Form1X2Jobs.scenario.txt; the stand-in prints each CAN message it is sent.
<Collection("Application data folder")>
Public Class DialogJobsTests
    Implements IDisposable
    ''' <summary>
    ''' Each test gets its own application data folder from OwnAppData.Use, and Dispose deletes it
    ''' with everything under it, so nothing one test writes is seen by the next.
    ''' </summary>
    Private ReadOnly AppData As String = OwnAppData.Use()
    ''' <summary>
    ''' Field initialisers run before the constructor body, so this holds the real console writer
    ''' from before the redirect, and Dispose can put it back.
    ''' </summary>
    Private ReadOnly Out As TextWriter = Console.Out
    Private ReadOnly Printed As New StringWriter
    Private ReadOnly Main As Form1

    Public Sub New()
        ' Everything written to Console after this point lands in Printed, from any thread,
        ' including the printed CAN messages the tests search for.
        Console.SetOut(TextWriter.Synchronized(Printed))
        ' MapDriver.Failures is shared between tests, so it is cleared here; Assert.Empty on it
        ' then sees only what this test caused.
        MapDriver.Failures.Clear()
        Main = X2Jobs.OpenMain(OwnAppData.NewRegistration())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disconnect acts only when the X2 connection is up, so tests that never connected pass
        ' through it; it runs before the forms are closed and the folder is deleted.
        X2Jobs.Disconnect(Main)
        FormDriver.CloseAll()
        ' The console is restored only after the forms are closed, so any last output still goes
        ' to Printed.
        Console.SetOut(Out)
        Directory.Delete(AppData, True)
    End Sub

    Private Function Output() As String
        ' A snapshot of all text printed so far; WaitFor conditions call this over and over until
        ' the expected line appears.
        SyncLock Printed
            Return Printed.ToString()
        End SyncLock
    End Function

    ' Mono shows a MsgBox as a form titled with the program's name; this notes and answers it.
    Private Sub OnMessageBox(Answer As String, Shown As List(Of String))
        ' Each box answered through this call adds Answer to Shown once, so Shown.Count tells how
        ' many boxes the test saw.
        MapDriver.Answer("SelviBex", Sub(Box)
                                         Shown.Add(Answer)
                                         MapDriver.Pressing(Answer)(Box)
                                     End Sub)
    End Sub

    ' Once the map has gone to the BaseLink, near the cars, zooming in sets car 1001's marker apart.
    Private Sub ConnectAndWaitForTheCars()
        X2Jobs.Connect(Main)
        ' And evaluates both sides; the test goes on only once car 1005's marker exists and the
        ' map has been given a position.
        Assert.True(FormDriver.WaitFor(Function() X2Jobs.Marker(Main, 1005) IsNot Nothing And Main.GMap1.Position <> Nothing))
        For Each Click In {1, 2, 3}
            Main.MapZoomIn.PerformClick()
        Next
    End Sub

    <Fact>
    Public Sub MarkerMenuSendsACustomFlagToTheCar()
        ConnectAndWaitForTheCars()
        ' The handler is registered before the menu opens the dialog, because it runs when the
        ' dialog appears.
        FormDriver.OnOpen(Of SendSingleFlag)(Sub(Dialog) Dialog.BlueFlagBTN.PerformClick())
        X2Jobs.MarkerMenu(Main, 1001, "Send Custom Flag")
        Assert.Null(FormDriver.Failure)
        ' Sending is not immediate, so the output is polled; the printed text is passed as the
        ' message so a failure shows what was sent instead.
        Assert.True(FormDriver.WaitFor(Function() Output().Contains("CAN 336 to 1001: flag Blue,")), Output())
    End Sub

    <Fact>
    Public Sub MarkerMenuSendsACANMessageToTheCar()
        ConnectAndWaitForTheCars()
        ' Captured inside the dialog handler and checked only after the dialog has closed.
        Dim Transponder As String = Nothing
        FormDriver.OnOpen(Of CANMessage)(Sub(Dialog)
                                             Transponder = Dialog.TransponderTB.Text
                                             ' The ID is read as hex: 1A0 is 416, the number
                                             ' printed after "CAN". DataTB8's "1" comes out as 01,
                                             ' and the untouched bytes print as 00.
                                             Dialog.HexIDTB.Text = "1A0"
                                             Dialog.DataTB1.Text = "A5"
                                             Dialog.DataTB8.Text = "1"
                                             Dialog.SendBTN.PerformClick()
                                         End Sub)
        X2Jobs.MarkerMenu(Main, 1001, "Send CAN Message")
        Assert.Null(FormDriver.Failure)
        Assert.Equal("1001", Transponder)
        ' No wait here: the line is expected to be printed by the time the menu click returns.
        ' Expiry 120 and priority 2 were never set by the test.
        Assert.Contains("CAN 416 to 1001: rtr False, data A5 00 00 00 00 00 00 01, expires 120, priority 2", Output())
    End Sub

    <Fact>
    Public Sub CANMessageRejectsBadTransponderDataAndID()
        ConnectAndWaitForTheCars()
        Dim Shown As New List(Of String)
        FormDriver.OnOpen(Of CANMessage)(Sub(Dialog)
                                             ' Eight bad inputs: letters in the transponder, a
                                             ' non-hex byte, a three-digit byte, an over-long ID,
                                             ' an empty ID, a space in the transponder, a
                                             ' transponder one past UInteger.MaxValue, and a
                                             ' non-numeric timeout.
                                             For Each Bad In New Action() {Sub() Dialog.TransponderTB.Text = "10a1", Sub() Dialog.DataTB3.Text = "1G", Sub() Dialog.DataTB4.Text = "100", Sub() Dialog.HexIDTB.Text = "10000", Sub() Dialog.HexIDTB.Text = "", Sub() Dialog.TransponderTB.Text = "10 01", Sub() Dialog.TransponderTB.Text = "4294967296", Sub() Dialog.TimeoutCB.Text = "ten"}
                                                 ' Every pass first resets all checked fields to
                                                 ' valid values, so each send has exactly one bad
                                                 ' field.
                                                 Dialog.TransponderTB.Text = "1001"
                                                 Dialog.HexIDTB.Text = "7FF"
                                                 Dialog.DataTB3.Text = "00"
                                                 Dialog.DataTB4.Text = "00"
                                                 Bad()
                                                 ' Registered again on each pass, so every
                                                 ' rejection's message box is answered and counted.
                                                 OnMessageBox("OK", Shown)
                                                 Dialog.SendBTN.PerformClick()
                                             Next
                                         End Sub)
        X2Jobs.MarkerMenu(Main, 1001, "Send CAN Message")
        Assert.Null(FormDriver.Failure)
        Assert.Empty(MapDriver.Failures)
        ' Eight boxes for eight bad inputs: each one is refused with exactly one message.
        Assert.Equal(8, Shown.Count)
        ' 7FF is 2047, so the absence of "CAN 2047" shows that none of the eight attempts sent
        ' anything.
        Assert.DoesNotContain("CAN 2047", Output())
    End Sub

    <Fact>
    Public Sub CompetitorEditorListsSearchesFiltersInsertsEditsAndDeletesThroughX2()
        ' Only a connection is needed here; without one the editor is refused, as the last test
        ' shows.
        X2Jobs.Connect(Main)
        Dim Rows As New List(Of String)
        Dim Asked As String = Nothing
        Dim Shown As New List(Of String)
        FormDriver.OnOpen(Of CompetitorEditor)(
            Sub(Editor)
                ' The last names (column 3), sorted and joined, so the assertion does not depend
                ' on the list's row order.
                Dim Names = Function() String.Join(" ", Editor.CompetitorListLB.Items.Cast(Of ListViewItem).Select(Function(r) r.SubItems(3).Text).OrderBy(Function(n) n))
                Rows.Add(Names())
                ' Search text "RAY" leaves the one row whose last name is "Ray", so the search
                ' ignores case.
                Editor.SearchTB.Text = "RAY"
                Rows.Add(Names())
                ' The search is cleared before the class filter, so the two filters never combine.
                Editor.SearchTB.Text = ""
                Editor.ClassesLB.Items.Cast(Of ListViewItem).First(Function(c) c.Text = "GT").Selected = True
                Rows.Add(Names())
                ' Clearing the class selection brings back the full list, which the later row
                ' counts rely on.
                Editor.ClassesLB.SelectedItems.Clear()

                FormDriver.OnOpen(Of EditCompetitor)(Sub(Edit)
                                                         Edit.NumberTB.Text = "33"
                                                         Edit.ClassCB.Text = "Touring"
                                                         Edit.FirstNameTB.Text = "Dee"
                                                         Edit.LastNameTB.Text = "Kay"
                                                         ' The space makes the racelink invalid; the save is
                                                         ' refused with one OK box, as the next assert
                                                         ' checks.
                                                         Edit.RacelinkTB.Text = "10 04"
                                                         OnMessageBox("OK", Shown)
                                                         Edit.SaveBTN.PerformClick()
                                                         Assert.Equal({"OK"}, Shown)
                                                         Edit.RacelinkTB.Text = "1004"
                                                         ' Next saves the current entry and clears the
                                                         ' fields; this is how the first new competitor gets
                                                         ' saved, since its Save was refused.
                                                         Edit.NextBTN.PerformClick()
                                                         Assert.Equal("", Edit.LastNameTB.Text)
                                                         ' The second entry keeps no first name and no valid
                                                         ' racelink; the final held list shows it with
                                                         ' transponder 4294967295, UInteger.MaxValue.
                                                         Edit.NumberTB.Text = "44"
                                                         Edit.LastNameTB.Text = "Moe"
                                                         Edit.SaveBTN.PerformClick()
                                                     End Sub)
                Editor.InsertCompBTN.PerformClick()
                Assert.Null(FormDriver.Failure)
                ' Three competitors at the start, plus two inserted, makes 5.
                Assert.True(FormDriver.WaitFor(Function() Editor.CompetitorListLB.Items.Count = 5))

                ' The row has to be selected before Edit is clicked, since the edit dialog opens
                ' on the selected competitor.
                Editor.CompetitorListLB.Items.Cast(Of ListViewItem).First(Function(r) r.SubItems(3).Text = "Ray").Selected = True
                FormDriver.OnOpen(Of EditCompetitor)(Sub(Edit)
                                                         Assert.Equal({"Bob", "1002"}, {Edit.FirstNameTB.Text, Edit.RacelinkTB.Text})
                                                         ' The GUID box is locked when editing, so saving
                                                         ' updates this competitor instead of adding one; the
                                                         ' held list has no second copy.
                                                         Assert.False(Edit.GUIDTB.Enabled)
                                                         Edit.LastNameTB.Text = "Roy"
                                                         Edit.SaveBTN.PerformClick()
                                                     End Sub)
                Editor.EditCompBTN.PerformClick()
                Assert.Null(FormDriver.Failure)
                Assert.True(FormDriver.WaitFor(Function() Names().Contains("Roy")))

                Editor.CompetitorListLB.Items.Cast(Of ListViewItem).First(Function(r) r.SubItems(3).Text = "Fox").Selected = True
                ' The delete confirmation is answered Yes, and Asked records that it appeared.
                MapDriver.Answer("Delete Driver", Sub(Box)
                                                      Asked = "Delete Driver"
                                                      MapDriver.Pressing("Yes")(Box)
                                                  End Sub)
                Editor.DeleteCompBTN.PerformClick()
                ' Five rows, minus the deleted one, makes 4.
                Assert.True(FormDriver.WaitFor(Function() Editor.CompetitorListLB.Items.Count = 4))
                Rows.Add(Names())
            End Sub)
        Main.CompetitorEditorToolStripMenuItem.PerformClick()
        Assert.Null(FormDriver.Failure)
        ' Four snapshots: the full list, the search, the class filter, and the list after insert,
        ' edit and delete.
        Assert.Equal({"Fox Lee Ray", "Ray", "Fox Lee", "Kay Lee Moe Roy"}, Rows)
        Assert.Equal("Delete Driver", Asked)
        ' Read straight from X2Master, so the changes are shown to have reached the server, not
        ' only the list view.
        Dim Held = Main.X2Master.GetCompetitors().Select(Function(c) c.FirstName & " " & c.LastName & " " & c.Number & " " & c.RfTransponder)
        ' Ordinal order puts the entry with an empty first name first, because it starts with a
        ' space.
        Assert.Equal({" Moe 44 4294967295", "Ann Lee 7 1001", "Bob Roy 12 1002", "Dee Kay 33 1004"}, Held.OrderBy(Function(c) c, StringComparer.Ordinal))
    End Sub

    <Fact>
    Public Sub CompetitorEditorIsRefusedWithoutAnX2Connection()
        Dim Shown As New List(Of String)
        ' Registered before the click, because the refusal shows its box straight away.
        OnMessageBox("OK", Shown)
        Main.CompetitorEditorToolStripMenuItem.PerformClick()
        Assert.Equal({"OK"}, Shown)
        ' No editor form was opened.
        Assert.Null(FormDriver.OpenForm(Of CompetitorEditor)())
    End Sub
End Class
