' A Windows Forms window that lists the competitors held by an X2 connection, filters them by
' selected class and search text, and opens dialogs to edit, insert or delete them. On load it
' builds the columns of the two list views, takes the connection's competitor list into
' ListofDrivers, subscribes UpdateCompetitor to the connection's competitor notifications and
' draws the table. The subscription is removed when the form closes. Every change, whether a
' notification, a class selection or new search text, ends in UpdateTables, which picks a subset
' of ListofDrivers and passes it to PrintTables. Deletion is sent to the connection rather than
' applied to the local list.
Imports FenteTia
Imports MylapsSDK
Imports MylapsSDK.Objects

Public Class CompetitorEditor

    ''' <summary>
    ''' Must be set before the form loads, because Load reads competitors and subscribes through it
    ''' with no null check.
    ''' </summary>
    Public X2Master As X2Connection
    ''' <summary>
    ''' Working copy of the competitors, matched by GUID. LoadDriversFromX2 replaces it, and
    ''' UpdateCompetitor patches it afterwards.
    ''' </summary>
    Public ListofDrivers As New List(Of Competitor)

#Region "Loaders"
    Private Sub CompetitorEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClassesLB.View = View.Details
        ClassesLB.GridLines = True
        ClassesLB.FullRowSelect = True
        ' The single column is as wide as the list view minus 4 pixels.
        ClassesLB.Columns.Add("Name", ClassesLB.Width - 4, HorizontalAlignment.Left)

        CompetitorListLB.View = View.Details
        CompetitorListLB.GridLines = True
        CompetitorListLB.FullRowSelect = True
        CompetitorListLB.Columns.Add("No", 30, HorizontalAlignment.Left)
        CompetitorListLB.Columns.Add("Class", 70, HorizontalAlignment.Left)
        CompetitorListLB.Columns.Add("First Name", 110, HorizontalAlignment.Left)
        CompetitorListLB.Columns.Add("Last Name", 110, HorizontalAlignment.Left)
        CompetitorListLB.Columns.Add("Main Transponder", 120, HorizontalAlignment.Left)
        CompetitorListLB.Columns.Add("Backup Transponder", 120, HorizontalAlignment.Left)
        CompetitorListLB.Columns.Add("Racelink", 120, HorizontalAlignment.Left)
        ' The GUID sits at sub-item index 7, which EditCompetitor and DeleteCompBTN_Click read to
        ' find the driver, so this column must stay eighth.
        CompetitorListLB.Columns.Add("GUID", 200, HorizontalAlignment.Left)

        ' The list is loaded before subscribing, so incoming notifications patch a list that
        ' already exists.
        LoadDriversFromX2()

        X2Master.X2NotifyCompetitor.Add(AddressOf UpdateCompetitor)

        UpdateTables()
    End Sub
    ''' <summary>
    ''' Same signature as UpdateCompetitor, so Invoke can call it again on the UI thread.
    ''' </summary>
    Private Delegate Sub UpdateCompetitorDelagate(nType As MylapsSDKLibrary.MDP_NOTIFY_TYPE, competitorList As List(Of Competitor))
    Private Sub UpdateCompetitor(nType As MylapsSDK.MylapsSDKLibrary.MDP_NOTIFY_TYPE, competitorList As List(Of MylapsSDK.Objects.Competitor))
        ' Notifications may arrive off the UI thread. Invoke re-runs this method on the UI thread
        ' and blocks until it finishes, and the Return stops the body from running twice.
        If Me.InvokeRequired Then

            Me.Invoke(New UpdateCompetitorDelagate(AddressOf UpdateCompetitor), nType, competitorList)
            Return
        End If

        If nType = MylapsSDKLibrary.MDP_NOTIFY_TYPE.Notify_OnDriverDeleted Then
            For Each driver In competitorList
                ' Drivers are matched by GUID, and GUIDs not in the list are ignored.
                Dim RemoveDriver As Competitor = ListofDrivers.Find(Function(p) p.GUID = driver.GUID)
                If RemoveDriver Is Nothing Then
                Else
                    ListofDrivers.Remove(RemoveDriver)
                End If
            Next
        ElseIf nType = MylapsSDKLibrary.MDP_NOTIFY_TYPE.Notify_OnAllDriversDeleted Then
            ListofDrivers.Clear()
        Else
            ' Any other notification type is treated as add-or-update: unknown GUIDs are appended,
            ' and known ones are replaced.
            For Each driver As Competitor In competitorList
                Dim result As Competitor = ListofDrivers.Find(Function(p) p.GUID = driver.GUID)
                'looking for null result
                If result Is Nothing Then
                    ListofDrivers.Add(driver)
                Else
                    ' Replacing at the same index keeps the order. For example, a match at index 2
                    ' of 5 is removed, and the new object is inserted back at index 2.
                    Dim index As Integer = ListofDrivers.IndexOf(result)
                    ListofDrivers.Remove(result)
                    ListofDrivers.Insert(index, driver)
                End If
            Next
        End If

        UpdateTables()
    End Sub

    Private Sub LoadDriversFromX2()
        ' The field is then pointed at the returned list, so this Clear only empties the previous
        ' list object.
        ListofDrivers.Clear()
        ListofDrivers = X2Master.GetCompetitors
    End Sub
    Private Sub AddToClassList(ClassName As String)
        Dim Found As Boolean = False
        ' Exact, case-sensitive name comparison, adding the class only if it is absent. Nothing in
        ' this form removes entries, so a class stays listed after its last driver is gone.
        For X As Integer = ClassesLB.Items.Count - 1 To 0 Step -1
            If ClassName = (ClassesLB.Items(X).SubItems(0).Text) Then
                Found = True
                Exit For
            End If
        Next
        If Found = False Then
            ClassesLB.Items.Add(New ListViewItem(New String() {ClassName}))
        End If
    End Sub

    Private Sub PrintTables(templist As List(Of Competitor))
        CompetitorListLB.Items.Clear()
        ' Walks backwards, so rows appear in reverse list order. For example, a list of A, B, C
        ' shows C, B, A.
        For X As Integer = templist.Count - 1 To 0 Step -1
            Dim No As String = templist(X).Number
            Dim CompClass As String = templist(X).CompetitorClass
            Dim FName As String = templist(X).FirstName
            Dim LName As String = templist(X).LastName
            Dim MT As String = templist(X).MainTransponder.ToString
            'blank any invalid trannys
            If MT = UInt32.MaxValue.ToString Then
                MT = ""
            End If
            Dim BT As String = templist(X).BackupTransponder.ToString
            If BT = UInt32.MaxValue.ToString Then
                BT = ""
            End If
            Dim RaceLink As String = templist(X).RfTransponder.ToString
            If RaceLink = UInt32.MaxValue.ToString Then
                RaceLink = ""
            End If
            Dim GUID As String = templist(X).GUID.ToString

            Dim Row As New ListViewItem(New String() {No, CompClass, FName, LName, MT, BT, RaceLink, GUID})

            CompetitorListLB.Items.Add(Row)
            ' The class list is filled as a side effect of drawing. Only classes of displayed
            ' drivers are added, which is every driver on the first, unfiltered draw.
            AddToClassList(CompClass)
        Next

    End Sub

    ''' <summary>
    ''' Four cases follow: search text present or empty, combined with some classes selected or
    ''' none.
    ''' </summary>
    Private Sub UpdateTables()
        'Search and Class apply
        If SearchTB.Text <> "" Then
            If ClassesLB.SelectedItems.Count = 0 Then
                'Select all classes
                Dim templist As New List(Of Competitor)

                ' Case-insensitive substring match on names, number and the three transponder
                ' numbers. The raw numbers are searched, so a blank transponder still matches text
                ' such as "429", which is part of 4294967295.
                For Each driver In ListofDrivers.FindAll(Function(p) p.FirstName.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                    p.LastName.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                    p.Number.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                    p.MainTransponder.ToString.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                    p.BackupTransponder.ToString.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                    p.RfTransponder.ToString.ToLower.Contains(SearchTB.Text.ToLower))
                    templist.Add(driver)
                Next
                PrintTables(templist)
            Else
                Dim templist As New List(Of Competitor)

                For Each item As ListViewItem In ClassesLB.SelectedItems
                    ' Runs once per selected class, so results are grouped by class in selection
                    ' order. A driver must be in that class and also match the search text.
                    For Each driver In ListofDrivers.FindAll(Function(p) p.CompetitorClass = item.SubItems(0).Text And
                                                                            (p.FirstName.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                            p.LastName.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                            p.Number.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                            p.MainTransponder.ToString.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                            p.BackupTransponder.ToString.ToLower.Contains(SearchTB.Text.ToLower) Or
                                                                            p.RfTransponder.ToString.ToLower.Contains(SearchTB.Text.ToLower)))
                        templist.Add(driver)
                    Next
                Next

                PrintTables(templist)
            End If
        Else
            'no Search
            If ClassesLB.SelectedItems.Count = 0 Then
                'Select all classes
                PrintTables(ListofDrivers)
            Else
                Dim templist As New List(Of Competitor)
                For Each item As ListViewItem In ClassesLB.SelectedItems
                    ' Same per-class grouping as above, without any search condition.
                    For Each driver In ListofDrivers.FindAll(Function(p) p.CompetitorClass = item.SubItems(0).Text)
                        templist.Add(driver)
                    Next
                Next

                PrintTables(templist)
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Redrawing here may also add classes to ClassesLB through PrintTables.
    ''' </summary>
    Private Sub ClassesLB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ClassesLB.SelectedIndexChanged
        UpdateTables()
    End Sub

    Private Sub SearchTB_TextChanged(sender As Object, e As EventArgs) Handles SearchTB.TextChanged
        UpdateTables()
    End Sub

    Private Sub CompetitorListLB_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles CompetitorListLB.MouseDoubleClick
        EditCompetitor()
    End Sub
    Private Sub EditCompBTN_Click(sender As Object, e As EventArgs) Handles EditCompBTN.Click
        EditCompetitor()
    End Sub
    Private Sub EditCompetitor()
        ' Only the first selected row is used.
        If CompetitorListLB.SelectedIndices.Count <> 0 Then
            Using EditCompetitor As New EditCompetitor
                EditCompetitor.X2Master = X2Master
                ' Finds the driver whose GUID matches the text in column 7. If none matches,
                ' CurrentDriver is Nothing.
                EditCompetitor.CurrentDriver = ListofDrivers.Find(Function(p) p.GUID = CompetitorListLB.Items(CompetitorListLB.SelectedIndices(0)).SubItems(7).Text)
                Dim DR As DialogResult = EditCompetitor.ShowDialog
                If DR = DialogResult.OK Then

                Else

                End If
            End Using

        End If
    End Sub

    Private Sub CompetitorListLB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CompetitorListLB.SelectedIndexChanged
        ' Editing needs a selected row, so the button follows the selection.
        If CompetitorListLB.SelectedIndices.Count = 0 Then
            EditCompBTN.Enabled = False
        Else
            EditCompBTN.Enabled = True
        End If
    End Sub

    Private Sub CompetitorEditor_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Unsubscribes the handler added in Load, so the connection stops calling into this form
        ' once it closes.
        X2Master.X2NotifyCompetitor.Remove(AddressOf UpdateCompetitor)
    End Sub

    Private Sub InsertCompBTN_Click(sender As Object, e As EventArgs) Handles InsertCompBTN.Click
        ' Same dialog as editing, but no CurrentDriver is set.
        Using EditCompetitor As New EditCompetitor
            EditCompetitor.X2Master = X2Master
            Dim DR As DialogResult = EditCompetitor.ShowDialog
            If DR = DialogResult.OK Then

            Else

            End If
        End Using
    End Sub

    Private Sub DeleteCompBTN_Click(sender As Object, e As EventArgs) Handles DeleteCompBTN.Click
        If CompetitorListLB.SelectedIndices.Count = 0 Then
            Return
        End If
        ' Same GUID lookup as in EditCompetitor. The method returns silently if no driver matches.
        Dim tmpDriver As Competitor = ListofDrivers.Find(Function(p) p.GUID = CompetitorListLB.Items(CompetitorListLB.SelectedIndices(0)).SubItems(7).Text)
        If tmpDriver Is Nothing Then
            Return
        End If
        Dim MsgRet As MsgBoxResult = MsgBox("Are you sure you want to delete " & tmpDriver.FirstName & " " & tmpDriver.LastName, vbYesNo, "Delete Driver")
        If MsgRet = MsgBoxResult.Yes Then
            ' Only the connection is asked to delete. ListofDrivers and the table change when the
            ' resulting notification reaches UpdateCompetitor.
            X2Master.RemoveCompetitor(tmpDriver)
        End If
    End Sub

    Private Sub ImportDatabaseBTN_Click(sender As Object, e As EventArgs) Handles ImportDatabaseBTN.Click

    End Sub

    Private Sub ExportDatabaseBTN_Click(sender As Object, e As EventArgs) Handles ExportDatabaseBTN.Click

    End Sub
End Class
