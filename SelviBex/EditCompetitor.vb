' A Windows form for entering competitor details and passing each completed entry to
' X2Master.AddCompetitor. It can show an existing competitor for editing or start with blank
' fields. The caller sets X2Master, and optionally CurrentDriver, before the form loads, and Load
' copies CurrentDriver into the controls. Save and Next each build a PRIRIMEXCompetitor from the
' controls and add it. Save then closes the form, while Next clears the fields for another entry.
' WeSavedOne is set by Save, and Closing turns it into the form's DialogResult.
Imports FenteTia
Imports MylapsSDK.Objects
Imports MylapsSDK
Public Class EditCompetitor
    Public X2Master As X2Connection
    Public CurrentDriver As MylapsSDK.Objects.Competitor
    ''' <summary>
    ''' Becomes True once Save has added a competitor; the Closing handler reads it to choose OK or
    ''' Cancel.
    ''' </summary>
    Dim WeSavedOne = False

    Private Sub EditCompetitor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        PRIRIMEXDisplay.Display_CenterForm(Me, Nothing)
        ' With no CurrentDriver the controls keep their designer values, so the form serves for a
        ' fresh entry.
        If CurrentDriver IsNot Nothing Then
            NumberTB.Text = CurrentDriver.Number
            ClassCB.Text = CurrentDriver.CompetitorClass
            FirstNameTB.Text = CurrentDriver.FirstName
            LastNameTB.Text = CurrentDriver.LastName
            GUIDTB.Text = CurrentDriver.GUID
            ' An existing competitor's GUID is shown but locked. Next unlocks the box again once
            ' it clears the fields.
            GUIDTB.Enabled = False

            ' UInt32.MaxValue marks an unset transponder and is shown as an empty box. Save and
            ' Next write an empty box back as UInt32.MaxValue, so an unset transponder stays unset
            ' after a round trip.
            If CurrentDriver.MainTransponder = UInt32.MaxValue Then
                MainTranTB.Text = ""
            Else
                MainTranTB.Text = CurrentDriver.MainTransponder.ToString
            End If

            If CurrentDriver.BackupTransponder = UInt32.MaxValue Then
                BackupTranTB.Text = ""
            Else
                BackupTranTB.Text = CurrentDriver.BackupTransponder.ToString
            End If

            If CurrentDriver.RfTransponder = UInt32.MaxValue Then
                RacelinkTB.Text = ""
            Else
                RacelinkTB.Text = CurrentDriver.RfTransponder.ToString
            End If

            MainOwnerCH.Checked = CurrentDriver.IsMainTransponderOwner
            BackupOwnerCH.Checked = CurrentDriver.IsBackupTransponderOwner
            RacelinkOwnerCH.Checked = CurrentDriver.IsRfTransponderOwner

        End If
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub

    Private Sub SaveBTN_Click(sender As Object, e As EventArgs) Handles SaveBTN.Click
        Dim Competitor As New PRIRIMEXCompetitor

        Try
            With Competitor
                .CarNumber = NumberTB.Text
                .CarClass = ClassCB.Text
                .FirstName = FirstNameTB.Text
                .LastName = LastNameTB.Text
                ' For a loaded competitor this is the original GUID, since the disabled box cannot
                ' be changed.
                .GUID = GUIDTB.Text

                .MainOwner = MainOwnerCH.Checked
                .BackupOwner = BackupOwnerCH.Checked
                .RacelinkOwner = RacelinkOwnerCH.Checked

                If MainTranTB.Text = "" Then
                    .MainTransponder = UInt32.MaxValue
                Else
                    ' Non-empty text is converted on assignment. If that fails, a message is shown
                    ' and the handler stops before AddCompetitor.
                    .MainTransponder = MainTranTB.Text
                End If

                If BackupTranTB.Text = "" Then
                    .BackupTransponder = UInt32.MaxValue
                Else
                    .BackupTransponder = BackupTranTB.Text
                End If

                If RacelinkTB.Text = "" Then
                    .RacelinkTransponder = UInt32.MaxValue
                Else
                    .RacelinkTransponder = RacelinkTB.Text
                End If
            End With
        Catch ex As Exception
            ' Any exception raised while filling the object leads here, not only a bad transponder
            ' number. The form stays open with the typed values kept.
            MsgBox("Transponder Number is Invalid")
            Exit Sub
        End Try

        ' Reached only after all three transponder boxes were either empty or assigned without
        ' error.
        X2Master.AddCompetitor(Competitor)
        WeSavedOne = True
        Me.Close()
    End Sub


    Private Sub NextBTN_Click(sender As Object, e As EventArgs) Handles NextBTN.Click
        ' Builds the competitor the same way as Save, but keeps the form open afterwards.
        Dim Competitor As New PRIRIMEXCompetitor
        Try
            With Competitor
                .CarNumber = NumberTB.Text
                .CarClass = ClassCB.Text
                .FirstName = FirstNameTB.Text
                .LastName = LastNameTB.Text
                .GUID = GUIDTB.Text

                .MainOwner = MainOwnerCH.Checked
                .BackupOwner = BackupOwnerCH.Checked
                .RacelinkOwner = RacelinkOwnerCH.Checked

                If MainTranTB.Text = "" Then
                    .MainTransponder = UInt32.MaxValue
                Else
                    .MainTransponder = MainTranTB.Text
                End If

                If BackupTranTB.Text = "" Then
                    .BackupTransponder = UInt32.MaxValue
                Else
                    .BackupTransponder = BackupTranTB.Text
                End If

                If RacelinkTB.Text = "" Then
                    .RacelinkTransponder = UInt32.MaxValue
                Else
                    .RacelinkTransponder = RacelinkTB.Text
                End If
            End With
        Catch ex As Exception
            MsgBox("Transponder Number is Invalid")
            Exit Sub
        End Try
        X2Master.AddCompetitor(Competitor)
        ' The fields are cleared only after the add succeeds, so invalid transponder text stays in
        ' place for correction.
        NumberTB.Text = ""
        ClassCB.Text = ""
        FirstNameTB.Text = ""
        LastNameTB.Text = ""
        GUIDTB.Text = ""
        ' Re-enabled so a GUID can be typed for the next competitor, even if the form opened on an
        ' existing one.
        GUIDTB.Enabled = True
        MainTranTB.Text = ""
        BackupTranTB.Text = ""
        RacelinkTB.Text = ""
        MainOwnerCH.Checked = False
        BackupOwnerCH.Checked = False
        RacelinkOwnerCH.Checked = False

    End Sub

    ''' <summary>
    ''' Closing runs for Cancel, Save and the window's close box alike, so the dialog result is set
    ''' once here.
    ''' </summary>
    Private Sub EditCompetitor_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If WeSavedOne Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub
End Class
