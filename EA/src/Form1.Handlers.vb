' Event handlers for the main window of a loan-schedule program that keeps seven calculator forms,
' each held in an m_form field, as one document. New, Open, a recent-file pick, Exit and window
' closing each first check every form's m_Modify flag and offer to save through FileSave, which
' falls back to SaveAs when no file name is known. Only after that does NewFile replace the forms,
' and GetData then fills the new ones. The Start, Print and Export menus, the toolbar and hotspots
' on the home picture all pass their work to those forms. Load runs the license check, whose
' result IsKeyValid_ SetAppActivation copies onto each form, and then handles stored or pending
' product updates.
Imports ElbeZa.EA.Common
Imports System.IO
Imports VelleDex


Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Implements IMRUClient


#Region " File Menu"

    ''' <summary>
    ''' Shows the open dialog and, on OK, loads the chosen file and records its name in the
    ''' recent-files list. If GetData throws, the exception leaves this method before the name
    ''' reaches the list. Cancelling the dialog changes nothing here.
    ''' </summary>
    Private Sub Openfile()
        OpenFileDialog1.Filter = "Easy Amortization files (*.EAW)|*.EAW|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = True

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            GetData(OpenFileDialog1.FileName)
            m_MRUManager.Add(OpenFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Opens a known file without a dialog; the recent-files callback uses it. It applies the same
    ''' save prompt as the menu commands before NewFile and GetData run.
    ''' </summary>
    Private Sub FileOpen(ByVal fileName As String)
        Dim modified As Boolean = False
        ' One modified form is enough to raise the save prompt.
        If m_formregular.m_Modify Then
            modified = True
        End If
        If m_formballoon.m_Modify Then
            modified = True
        End If

        If m_formBiweek.m_Modify Then
            modified = True
        End If
        If m_formFormQuick.m_Modify Then
            modified = True
        End If
        If m_formFormVariablePrincipalPayment.m_Modify Then
            modified = True
        End If
        If m_formFormExtraPrincipalPayment.m_Modify Then
            modified = True
        End If

        If m_formInterestOnly.m_Modify Then
            modified = True
        End If
        If modified Then
            ' FileSave has to run before NewFile because NewFile disposes the forms that hold the
            ' unsaved values. A failed or cancelled save exits and keeps the current document. The
            ' Abort, Retry and Ignore cases cannot come from a Yes/No/Cancel box, so they are
            ' empty.
            Select Case MessageBox.Show("Do you want to save the changes?", "Warning", MessageBoxButtons.YesNoCancel)
                Case DialogResult.Yes
                    If Not FileSave() Then Exit Sub
                    NewFile()
                    GetData(fileName)
                Case DialogResult.No
                    NewFile()
                    GetData(fileName)
                Case DialogResult.Cancel
                    Exit Sub
                Case DialogResult.Abort
                Case DialogResult.Retry
                Case DialogResult.Ignore
            End Select
        Else
            NewFile()
            GetData(fileName)
        End If
    End Sub

    ''' <summary>
    ''' File &gt; Open, also reached from toolbar button 2. The forms are reset before the file
    ''' dialog appears, so cancelling that dialog still leaves a new empty document in place.
    ''' </summary>
    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim modified As Boolean = False
        If m_formregular.m_Modify Then
            modified = True
        End If
        If m_formballoon.m_Modify Then
            modified = True
        End If

        If m_formBiweek.m_Modify Then
            modified = True
        End If
        If m_formFormQuick.m_Modify Then
            modified = True
        End If
        If m_formFormVariablePrincipalPayment.m_Modify Then
            modified = True
        End If
        If m_formFormExtraPrincipalPayment.m_Modify Then
            modified = True
        End If

        If m_formInterestOnly.m_Modify Then
            modified = True
        End If
        If modified Then
            Select Case MessageBox.Show("Do you want to save the changes?", "Warning", MessageBoxButtons.YesNoCancel)
                Case DialogResult.Yes
                    If Not FileSave() Then Exit Sub
                    NewFile()
                    Openfile()
                Case DialogResult.No
                    NewFile()
                    Openfile()

                ' Cancel leaves the current document and the forms as they are.
                Case DialogResult.Cancel
                Case DialogResult.Abort
                Case DialogResult.Retry
                Case DialogResult.Ignore
            End Select
        Else
            NewFile()
            Openfile()
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the user cancels the dialog or the file cannot be written, and callers
    ''' treat that as a reason to abort.
    ''' The name is filled in only when a file name is already known; the file written becomes
    ''' the current one.
    ''' </summary>
    Private Function SaveAs() As Boolean
        SaveFileDialog1.Filter = "Easy Amortization files (*.EAW)|*.EAW|All files (*.*)|*.*"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True
        ' With no stored name, or an empty one, the dialog keeps whatever FileName it already
        ' holds. Otherwise it is filled in from the current document's name.
        If m_FileName Is Nothing Then
        ElseIf m_FileName.Length = 0 Then
        Else
            SaveFileDialog1.FileName = m_FileName
        End If

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                ' m_FileName changes only when SaveData reports success. A False result falls
                ' through to the final Return False. An exception from SaveData is shown in a
                ' message box and also ends in False.
                If SaveData(SaveFileDialog1.FileName) Then m_FileName = SaveFileDialog1.FileName : Return True
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' Save As from the menu; the success flag is not needed here.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        SaveAs()
    End Sub

    ''' <summary>
    ''' File &gt; Exit, also reached from toolbar button 13. The End statement stops the process at
    ''' once without raising FormClosing, so this prompt is the only save check on this path. A save
    ''' that fails keeps the program running.
    ''' </summary>
    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        Dim modified As Boolean = False
        If m_formregular.m_Modify Then
            modified = True
        End If
        If m_formballoon.m_Modify Then
            modified = True
        End If

        If m_formBiweek.m_Modify Then
            modified = True
        End If
        If m_formFormQuick.m_Modify Then
            modified = True
        End If
        If m_formFormVariablePrincipalPayment.m_Modify Then
            modified = True
        End If
        If m_formFormExtraPrincipalPayment.m_Modify Then
            modified = True
        End If

        If m_formInterestOnly.m_Modify Then
            modified = True
        End If

        If modified Then
            Select Case MessageBox.Show("Do you want to save the changes?", "Warning", MessageBoxButtons.YesNoCancel)
                Case DialogResult.Yes
                    If Not FileSave() Then Exit Sub
                    End
                Case DialogResult.No
                    End
                Case DialogResult.Cancel
                Case DialogResult.Abort
                Case DialogResult.Retry
                Case DialogResult.Ignore
            End Select
        Else
            End
        End If
    End Sub

#End Region

#Region " Start Menu "
    ''' <summary>
    ''' Each Start item opens its calculator modally. Any result other than OK clears that form's
    ''' Changed flag, and a dialog closed with OK keeps it.
    ''' </summary>
    Private Sub MenuItem_Start_Bi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Start_Bi.Click


        If m_formBiweek.ShowDialog() <> DialogResult.OK Then
            m_formBiweek.Changed = False
        End If
    End Sub
    Private Sub MenuItem_Start_Interest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Start_Interest.Click
        If m_formInterestOnly.ShowDialog() <> DialogResult.OK Then
            m_formInterestOnly.Changed = False
        End If
    End Sub

    Private Sub MenuItem_Start_Extra_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Start_Extra.Click
        If m_formFormExtraPrincipalPayment.ShowDialog() <> DialogResult.OK Then
            m_formFormExtraPrincipalPayment.Changed = False
        End If
    End Sub
    Private Sub MenuItem_Start_Variable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Start_Variable.Click
        If m_formFormVariablePrincipalPayment.ShowDialog() <> DialogResult.OK Then
            m_formFormVariablePrincipalPayment.Changed = False
        End If
    End Sub


    Private Sub MenuItem_Start_Quick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Start_Quick.Click
        If m_formFormQuick.ShowDialog() <> DialogResult.OK Then
            m_formFormQuick.Changed = False
        End If
    End Sub

#End Region

#Region " Config Menu "

    ''' <summary>
    ''' Company details dialog; its result needs no follow-up here.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        Dim f As New FormCompany
        If f.ShowDialog() = DialogResult.OK Then
        End If
    End Sub

#End Region

#Region " Print Menu"
    ''' <summary>
    ''' Every print, preview and export item only calls the matching method on its calculator form.
    ''' The Popup handlers at the end of this class enable these items.
    ''' </summary>
    Private Sub MenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        m_formregular.PrintPreview()
    End Sub

    Private Sub MenuItem22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        m_formregular.printSchedule()
    End Sub
    Private Sub MenuItem25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem25.Click
        m_formregular.exportSchedule()
    End Sub

    Private Sub MenuItem23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem23.Click
        m_formballoon.printSchedule()
    End Sub

    Private Sub MenuItem21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem21.Click
        m_formballoon.PrintPreview()
    End Sub
    Private Sub MenuItem26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem26.Click
        m_formballoon.exportSchedule()
    End Sub

    Private Sub MenuItem28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem28.Click
        m_formInterestOnly.printSchedule()
    End Sub

    Private Sub MenuItem27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem27.Click
        m_formBiweek.printSchedule()
    End Sub

    Private Sub MenuItem30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem30.Click
        m_formInterestOnly.PrintPreview()

    End Sub

    Private Sub MenuItem32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem32.Click
        m_formInterestOnly.exportSchedule()
    End Sub

    Private Sub MenuItem29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem29.Click
        m_formBiweek.PrintPreview()
    End Sub

    Private Sub MenuItem31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem31.Click
        m_formBiweek.exportSchedule()
    End Sub

    Private Sub MenuItem35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem35.Click
        m_formFormVariablePrincipalPayment.exportSchedule()
    End Sub

    Private Sub MenuItem34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem34.Click
        m_formFormVariablePrincipalPayment.PrintPreview()
    End Sub

    Private Sub MenuItem33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem33.Click
        m_formFormVariablePrincipalPayment.printSchedule()
    End Sub


    Private Sub MenuItem36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem36.Click
        m_formFormExtraPrincipalPayment.printSchedule()
    End Sub

    Private Sub MenuItem38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem38.Click
        m_formFormExtraPrincipalPayment.PrintPreview()
    End Sub

    Private Sub MenuItem37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem37.Click
        m_formFormExtraPrincipalPayment.exportSchedule()
    End Sub
#End Region

#Region " Home screen"
    ''' <summary>
    ''' Clicks on the home picture are handled through MouseUp, which carries the pointer position.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
    End Sub

    ''' <summary>
    ''' Hit-tests the release point against seven rectangles that share the column 503 &lt; X &lt;
    ''' 658 and have separate Y bands. The bounds are strict, so points on a border match nothing.
    ''' The bands do not overlap, so at most one dialog opens. Example: a release at (600, 200)
    ''' fails every test except 188 &lt; Y &lt; 215 and opens the balloon form. A release at (600,
    ''' 60) falls between bands and does nothing.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        If e.X > 503 And e.X < 658 And (e.Y > 14 And e.Y < 41) Then
            If m_formregular.ShowDialog() <> DialogResult.OK Then m_formregular.Changed = False
        End If
        If e.X > 503 And e.X < 658 And (e.Y > 71 And e.Y < 94) Then
            If m_formBiweek.ShowDialog() <> DialogResult.OK Then m_formBiweek.Changed = False
        End If

        If e.X > 503 And e.X < 658 And (e.Y > 126 And e.Y < 154) Then
            If m_formFormExtraPrincipalPayment.ShowDialog() <> DialogResult.OK Then m_formFormExtraPrincipalPayment.Changed = False
        End If
        If e.X > 503 And e.X < 658 And (e.Y > 188 And e.Y < 215) Then
            If m_formballoon.ShowDialog() <> DialogResult.OK Then m_formballoon.Changed = False
        End If
        If e.X > 503 And e.X < 658 And (e.Y > 249 And e.Y < 277) Then
            If m_formFormVariablePrincipalPayment.ShowDialog() <> DialogResult.OK Then m_formFormVariablePrincipalPayment.Changed = False
        End If
        If e.X > 503 And e.X < 658 And (e.Y > 312 And e.Y < 341) Then
            If m_formInterestOnly.ShowDialog() <> DialogResult.OK Then m_formInterestOnly.Changed = False
        End If
        If e.X > 503 And e.X < 658 And (e.Y > 365 And e.Y < 394) Then
            If m_formFormQuick.ShowDialog() <> DialogResult.OK Then m_formFormQuick.Changed = False
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Shows the About box; any failure while creating or showing it appears as a message and does
    ''' not escape.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click


        Try
            Dim f As New About

            f.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves to the current file, or asks for a name through SaveAs when none is known. Exceptions
    ''' become a message and False. New, Open, Exit and closing use False to stop before they
    ''' discard anything.
    ''' </summary>
    Private Function FileSave() As Boolean
        If m_FileName Is Nothing Then Return SaveAs()
        If m_FileName.Length = 0 Then Return SaveAs()
        Try
            Return SaveData(m_FileName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function
    ''' <summary>
    ''' File &gt; Save; the result only matters to callers that go on to replace the document.
    ''' </summary>
    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        FileSave()
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Tag is compared as a number through late binding. Close, New and Open do what File >
        ' Exit, New and Open do, which ask to save unsaved changes first.
        If e.Button.Tag = 13 Then '//Close
            ' Tag 13 is tested apart from the If chain below. It equals none of the later values,
            ' so Exit is the only action for that button.
            MenuItem17_Click(sender, e)
        End If
        If e.Button.Tag = 1 Then '//New
            MenuItem2_Click(sender, e)
        ElseIf e.Button.Tag = 2 Then '//Open
            MenuItem3_Click(sender, e)
        ElseIf e.Button.Tag = 3 Then '//Save
            FileSave()
        ElseIf e.Button.Tag = 4 Then '//Company Info 


        ElseIf e.Button.Tag = 5 Then '//Regular 
            ' Buttons 5 to 11 open the calculators the same way the Start menu does. Buttons 4 and
            ' 12 do nothing in this handler.
            If m_formregular.ShowDialog() <> DialogResult.OK Then
                m_formregular.Changed = False
            End If
        ElseIf e.Button.Tag = 6 Then '//Balloon
            If m_formballoon.ShowDialog() <> DialogResult.OK Then
                m_formballoon.Changed = False
            End If
        ElseIf e.Button.Tag = 7 Then '//Bi-weekly
            If m_formBiweek.ShowDialog() <> DialogResult.OK Then
                m_formBiweek.Changed = False
            End If
        ElseIf e.Button.Tag = 8 Then '//Interest only
            If m_formInterestOnly.ShowDialog() <> DialogResult.OK Then
                m_formInterestOnly.Changed = False
            End If
        ElseIf e.Button.Tag = 9 Then '//extra principal payment
            If m_formFormExtraPrincipalPayment.ShowDialog() <> DialogResult.OK Then
                m_formFormExtraPrincipalPayment.Changed = False
            End If
        ElseIf e.Button.Tag = 10 Then '//variable principal payment
            If m_formFormVariablePrincipalPayment.ShowDialog() <> DialogResult.OK Then
                m_formFormVariablePrincipalPayment.Changed = False
            End If
        ElseIf e.Button.Tag = 11 Then '//quick
            If m_formFormQuick.ShowDialog() <> DialogResult.OK Then
                m_formFormQuick.Changed = False
            End If
        ElseIf e.Button.Tag = 12 Then '//about
        End If
    End Sub

    ''' <summary>
    ''' File &gt; New, also reached from toolbar button 1. A failed or cancelled save leaves the
    ''' current document untouched.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Dim modified As Boolean = False
        If m_formregular.m_Modify Then
            modified = True
        End If
        If m_formballoon.m_Modify Then
            modified = True
        End If

        If m_formBiweek.m_Modify Then
            modified = True
        End If
        If m_formFormQuick.m_Modify Then
            modified = True
        End If
        If m_formFormVariablePrincipalPayment.m_Modify Then
            modified = True
        End If
        If m_formFormExtraPrincipalPayment.m_Modify Then
            modified = True
        End If

        If m_formInterestOnly.m_Modify Then
            modified = True
        End If
        If modified Then
            Select Case MessageBox.Show("Do you want to save the changes?", "Warning", MessageBoxButtons.YesNoCancel)
                Case DialogResult.Yes
                    If Not FileSave() Then Exit Sub
                    NewFile()
                Case DialogResult.No
                    NewFile()
                Case DialogResult.Cancel
                Case DialogResult.Abort
                Case DialogResult.Retry
                Case DialogResult.Ignore
            End Select
        Else
            NewFile()
        End If
    End Sub

    ''' <summary>
    ''' Replaces all seven schedule forms with new instances, which discards every unsaved value,
    ''' and leaves no file name, so the next Save asks for one.
    ''' </summary>
    Sub NewFile()
        'Reset all data; the replaced forms are disposed, which frees their windows
        For Each a_Form As Form In New Form() {m_formregular, m_formballoon, m_formBiweek, m_formFormQuick, m_formFormVariablePrincipalPayment, m_formFormExtraPrincipalPayment, m_formInterestOnly}
            ' Each old form is disposed before its field gets a new instance, so no window of the
            ' previous document stays alive.
            a_Form.Dispose()
        Next
        m_formregular = New FormRegular
        m_formballoon = New FormBalloon
        m_formBiweek = New FormBiWeekly
        m_formFormQuick = New FormQuick
        m_formFormVariablePrincipalPayment = New FormVariablePrincipalPayment
        m_formFormExtraPrincipalPayment = New FormExtraPrincipalPayment
        m_formInterestOnly = New FormInterestOnly
        m_FileName = Nothing
        ' Must come after the new forms are created, because it writes Author on the instances
        ' that the fields now hold.
        SetAppActivation()
    End Sub

    ''' <summary>
    ''' Asked on every normal close of the main window. A Yes whose save fails, or a Cancel, sets
    ''' e.Cancel so the window stays open. No lets the close go ahead and discards the changes.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim modified As Boolean = False
        If m_formregular.m_Modify Then
            modified = True
        End If
        If m_formballoon.m_Modify Then
            modified = True
        End If

        If m_formBiweek.m_Modify Then
            modified = True
        End If
        If m_formFormQuick.m_Modify Then
            modified = True
        End If
        If m_formFormVariablePrincipalPayment.m_Modify Then
            modified = True
        End If
        If m_formFormExtraPrincipalPayment.m_Modify Then
            modified = True
        End If

        If m_formInterestOnly.m_Modify Then
            modified = True
        End If
        If modified Then
            Select Case MessageBox.Show("Do you want to save the changes?", "Warning", MessageBoxButtons.YesNoCancel)
                Case DialogResult.Yes
                    If Not FileSave() Then e.Cancel = True : Exit Sub
                Case DialogResult.No
                Case DialogResult.Cancel
                    e.Cancel = True : Exit Sub
                Case DialogResult.Abort
                Case DialogResult.Retry
                Case DialogResult.Ignore
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Callback from the recent-files manager. Its parameter hides the m_FileName field inside this
    ''' method, so the field is not touched here.
    ''' </summary>
    Private Sub OpenMRUFile(ByVal m_fileName As String) Implements IMRUClient.OpenMRUFile
        FileOpen(m_fileName)
    End Sub

    ''' <summary>
    ''' Sets up the recent-files menu under its registry path and the help file that opens at its
    ''' contents page, then checks the license and may offer a renewal. The wait cursor is reset
    ''' both in the Catch, before the message box, and in Finally. Update handling then runs in its
    ''' own Try, whose errors are ignored, so a failure there does not stop the window from loading.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Cursor.Current = Cursors.WaitCursor

            m_MRUManager.Initialize(Me, MenuItem39, "Software\ValdaLor\EAW")

            HelpProvider1.HelpNamespace = "ea.chm"
            HelpProvider1.SetShowHelp(Me, True)
            HelpProvider1.SetHelpNavigator(Me, HelpNavigator.TableOfContents)
            Call GetRegistrationInfo(True)

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try

        Try
            ' A stored update flag is cleared before InstallUpdate runs, so a failing install is
            ' not retried on every start. A nonblank UpdatePath_ afterwards ends the program.
            ' Without the stored flag, the key object is only asked whether an update is pending.
            If ProductRegUpdateValue Then
                ProductRegUpdateValue = False
                InstallUpdate()
                If UpdatePath_.Trim.Length > 0 Then
                    End
                End If
            Else
                SetProductHardUpdateIfExists()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies an activation code. A nonblank RenewalCode is imported directly, and otherwise the
    ''' setup dialog lets the user enter one. Only when the setup reports NeedRefresh is the key
    ''' checked again and the registration state reloaded.
    ''' </summary>
    Private Sub OnActivate(ByVal RenewalCode As String)
        Dim a_Setup As EasyEA.CodeSetup = Nothing
        Dim a_Message1 As String = ""
        Dim a_Message2 As String = ""
        Dim a_IsKeyValid As Boolean = False

        a_Setup = New EasyEA.CodeSetup
        If RenewalCode.Trim.Length > 0 Then
            a_Setup.ImportSetupCode(RenewalCode.Trim)
        Else
            a_Setup.ShowDialog()
        End If
        If a_Setup.NeedRefresh Then
            If EAKey_ Is Nothing Then
                EAKey_ = New EasyEA.clsMain
            End If
            a_IsKeyValid = EAKey_.IsPracticeValid(EasyEA.clsMain.EAModules.EasyAmortization, a_Message1, a_Message2, False)
            If a_IsKeyValid Then
                MessageBox.Show("Congratulations! Easy Amortization has been successfully activated.")
            End If
            ' Passing False stops GetRegistrationInfo from offering the renewal again. Without it,
            ' GetRegistrationInfo and OnActivate could call each other repeatedly.
            Call GetRegistrationInfo(False)
        End If
    End Sub

    ''' <summary>
    ''' Validates the license into IsKeyValid_, applies the result to the forms and puts the first
    ''' message in the status bar. The second message is shown only when it is nonblank and the user
    ''' is not asked about a renewal instead. With CheckRenewalCode set and a renewal-type code, a
    ''' nonblank renewal code leads to a Yes/No prompt whose default is No. Yes activates with that
    ''' code, and No shows the second message.
    ''' </summary>
    Private Sub GetRegistrationInfo(ByVal CheckRenewalCode As Boolean)
        Dim a_Message1 As String = ""
        Dim a_Message2 As String = ""
        Dim a_CodeTypeIsRenewal As Boolean = False
        If EAKey_ Is Nothing Then
            EAKey_ = New EasyEA.clsMain
        End If
        IsKeyValid_ = EAKey_.IsPracticeValid(EasyEA.clsMain.EAModules.EasyAmortization, a_Message1, a_Message2, a_CodeTypeIsRenewal)

        Call SetAppActivation()
        StatusBarPanel1.Text = a_Message1
        If CheckRenewalCode And a_CodeTypeIsRenewal Then
            Dim a_IsRenewalCodeMatched As Boolean = False
            Dim a_RenewalCode As String = EAKey_.GetRenewalCode(a_IsRenewalCodeMatched)
            If a_RenewalCode.Trim.Length > 0 Then
                Dim a_Buf As String = "Congratulations! Your software subscription has been renewed. To update license on this machine, click YES."
                If (MessageBox.Show(a_Buf, "Code Renewal", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) = DialogResult.Yes) Then
                    Call OnActivate(a_RenewalCode.Trim)
                ElseIf a_Message2.Trim.Length > 0 Then
                    MessageBox.Show(a_Message2)
                End If
            ElseIf Not a_IsRenewalCodeMatched Then
                If a_Message2.Trim.Length > 0 Then
                    MessageBox.Show(a_Message2)
                End If
            End If
        Else
            If a_Message2.Trim.Length > 0 Then
                MessageBox.Show(a_Message2)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the license state onto every calculator form through the Author property of Form3. A
    ''' valid key sets a fixed name, and an invalid one sets an empty string. It runs after each
    ''' license check and after NewFile, because new forms do not carry the earlier value. CType
    ''' throws if a field does not hold a Form3.
    ''' </summary>
    Private Sub SetAppActivation()

        If IsKeyValid_ Then

            CType(m_formregular, Form3).Author = "Jordan Sample"
            CType(m_formballoon, Form3).Author = "Jordan Sample"
            CType(m_formBiweek, Form3).Author = "Jordan Sample"
            CType(m_formFormQuick, Form3).Author = "Jordan Sample"
            CType(m_formFormVariablePrincipalPayment, Form3).Author = "Jordan Sample"
            CType(m_formFormExtraPrincipalPayment, Form3).Author = "Jordan Sample"
            CType(m_formInterestOnly, Form3).Author = "Jordan Sample"

        Else
            CType(m_formregular, Form3).Author = ""
            CType(m_formballoon, Form3).Author = ""
            CType(m_formBiweek, Form3).Author = ""
            CType(m_formFormQuick, Form3).Author = ""
            CType(m_formFormVariablePrincipalPayment, Form3).Author = ""
            CType(m_formFormExtraPrincipalPayment, Form3).Author = ""
            CType(m_formInterestOnly, Form3).Author = ""

        End If


    End Sub


    ''' <summary>
    ''' Asks the key object for the product update path. A found update comes back through the
    ''' OnUpdatePathFound event, which may end the program before this call returns. The function
    ''' returns False on every path, and errors are ignored.
    ''' </summary>
    Private Function InstallUpdate() As Boolean
        Try

            If EAKey_ Is Nothing Then
                EAKey_ = New EasyEA.clsMain
            End If
            EAKey_.GetProductUpdatePath()
            Return False
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Asks for confirmation first, because accepting the update closes the program. A No exits
    ''' without contacting the key object.
    ''' </summary>
    Private Sub OnDownloadUpdate()
        Try
            Dim a_Msg As String = "To download update, Easy Amortization needs to be closed." & vbNewLine & "Do you want to continue?"
            If MessageBox.Show(a_Msg, "Update Download", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                Exit Sub
            End If
            InstallUpdate()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the key object when an update is available. On Yes the path is stored in
    ''' UpdatePath_, the update is launched through the shell, and End stops this program at once
    ''' without the save prompt. On No nothing changes.
    ''' </summary>
    Private Sub EAKey__OnUpdatePathFound(ByVal Message As String, ByVal Path As String) Handles EAKey_.OnUpdatePathFound
        Dim a_Result As DialogResult = DialogResult.No
        a_Result = MessageBox.Show(Message, "ValdaLor Update", MessageBoxButtons.YesNo)
        If a_Result = DialogResult.Yes Then
            UpdatePath_ = Path
            Process.Start(Path)
            End
        End If
    End Sub

    ''' <summary>
    ''' Only a nonblank path sets the stored update flag. A blank path leaves any earlier value in
    ''' place.
    ''' </summary>
    Private Sub SetHardUpdateKey(ByVal Path As String)
        If Path.Trim.Length > 0 Then
            ProductRegUpdateValue = True
        End If
    End Sub

    ''' <summary>
    ''' Stored in the registry as the text of a Boolean under the Preference key. Get turns that
    ''' text back into a Boolean, so a stored "True" reads as True. A missing value, or any error
    ''' while reading, gives False. Set ignores write errors. Both accessors close the key in
    ''' Finally, even after a failure.
    ''' </summary>
    Private Shared Property ProductRegUpdateValue() As Boolean
        Get
            Dim a_Result As Boolean = False
            Dim a_RegistrationKey As Microsoft.Win32.RegistryKey = Nothing
            Try
                Dim a_Val As Object = Nothing
                a_RegistrationKey = GetRegKey("Software\ValdaLor\EAW\Preference", False)
                a_Val = a_RegistrationKey.GetValue("ProductUpdate")
                If Not a_Val Is Nothing Then
                    a_Result = a_Val.ToString
                End If
            Catch ex As Exception

            Finally
                If Not a_RegistrationKey Is Nothing Then a_RegistrationKey.Close()
            End Try
            Return a_Result
        End Get
        Set(ByVal Value As Boolean)
            Dim a_RegistrationKey As Microsoft.Win32.RegistryKey = Nothing
            Try

                a_RegistrationKey = GetRegKey("Software\ValdaLor\EAW\Preference", True)
                a_RegistrationKey.SetValue("ProductUpdate", Value.ToString, Microsoft.Win32.RegistryValueKind.String)
            Catch ex As Exception

            Finally
                If Not a_RegistrationKey Is Nothing Then a_RegistrationKey.Close()
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Opens the PDF manual from the program's own folder with its associated viewer. If the file
    ''' is missing, the full path it looked for is shown.
    ''' </summary>
    Private Sub OnPDFManual()
        Dim a_Path As String = Application.StartupPath & "\EAW.pdf"
        If File.Exists(a_Path) Then
            Process.Start(a_Path)
        Else
            MessageBox.Show(a_Path & " file not found.")
        End If
    End Sub

    ''' <summary>
    ''' Hands the address to the shell, which opens it in the default browser.
    ''' </summary>
    Private Sub OnOpenInternetBrowser(ByVal WebPath As String)
        Process.Start(WebPath)
    End Sub

    ''' <summary>
    ''' A pending update that the update service reports is flagged for the next start.
    ''' </summary>
    Private Sub SetProductHardUpdateIfExists()
        If EAKey_ Is Nothing Then
            EAKey_ = New EasyEA.clsMain
        End If
        ' The returned path goes to SetHardUpdateKey, which sets the flag only for a nonblank
        ' path.
        SetHardUpdateKey(EAKey_.GetProductHardUpdatePath())
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        ' Opens the help file that Load set on HelpProvider1.
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
    End Sub

    Private Sub MenuItem40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem40.Click
        OnPDFManual()
    End Sub

    Private Sub MenuItem41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem41.Click
        OnDownloadUpdate()
    End Sub

    ''' <summary>
    ''' Technical support opens its page in the browser.
    ''' </summary>
    Private Sub mnuTechSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTechSupport.Click
        OnOpenInternetBrowser(SupportPage)
    End Sub

    ''' <summary>
    ''' A preview item is enabled only while its calculator has a schedule; preview needs no
    ''' activation.
    ''' </summary>
    Private Sub MenuItem16_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem16.Popup, MenuItem16.Click
        MenuItem20.Enabled = Not m_formregular.tmp_Schedule Is Nothing
        MenuItem21.Enabled = Not m_formballoon.tmp_Schedule Is Nothing
        MenuItem29.Enabled = Not m_formBiweek.tmp_Schedule Is Nothing
        MenuItem30.Enabled = Not m_formInterestOnly.tmp_Schedule Is Nothing
        MenuItem34.Enabled = Not m_formFormVariablePrincipalPayment.tmp_Schedule Is Nothing
        MenuItem38.Enabled = Not m_formFormExtraPrincipalPayment.tmp_Schedule Is Nothing
    End Sub

    ''' <summary>
    ''' A print item is enabled only when its calculator has a schedule and that form's Printb
    ''' returns True. Printb is called only after tmp_Schedule is known to be non-null. The quick
    ''' calculator is not checked here.
    ''' </summary>
    Private Sub MenuItem12_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem12.Popup
        If m_formregular.tmp_Schedule Is Nothing Then
            MenuItem22.Enabled = False
        Else
            MenuItem22.Enabled = m_formregular.Printb()
        End If
        If m_formballoon.tmp_Schedule Is Nothing Then
            MenuItem23.Enabled = False
        Else
            MenuItem23.Enabled = m_formballoon.Printb()
        End If
        If m_formBiweek.tmp_Schedule Is Nothing Then
            MenuItem27.Enabled = False
        Else
            MenuItem27.Enabled = m_formBiweek.Printb()
        End If
        If m_formInterestOnly.tmp_Schedule Is Nothing Then
            MenuItem28.Enabled = False
        Else
            MenuItem28.Enabled = m_formInterestOnly.Printb()
        End If
        If m_formFormVariablePrincipalPayment.tmp_Schedule Is Nothing Then
            MenuItem33.Enabled = False
        Else
            MenuItem33.Enabled = m_formFormVariablePrincipalPayment.Printb()
        End If
        If m_formFormExtraPrincipalPayment.tmp_Schedule Is Nothing Then
            MenuItem36.Enabled = False
        Else
            MenuItem36.Enabled = m_formFormExtraPrincipalPayment.Printb()
        End If
    End Sub

    ''' <summary>
    ''' Export items follow the same rule as printing, a schedule plus Printb. The handler runs on
    ''' both Popup and Click, so the state is fresh each time the menu opens.
    ''' </summary>
    Private Sub MenuItem24_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem24.Popup, MenuItem24.Click
        If m_formregular.tmp_Schedule Is Nothing Then
            MenuItem25.Enabled = False
        Else
            MenuItem25.Enabled = m_formregular.Printb()
        End If
        If m_formballoon.tmp_Schedule Is Nothing Then
            MenuItem26.Enabled = False
        Else
            MenuItem26.Enabled = m_formballoon.Printb()
        End If
        If m_formBiweek.tmp_Schedule Is Nothing Then
            MenuItem31.Enabled = False
        Else
            MenuItem31.Enabled = m_formBiweek.Printb()
        End If
        If m_formInterestOnly.tmp_Schedule Is Nothing Then
            MenuItem32.Enabled = False
        Else
            MenuItem32.Enabled = m_formInterestOnly.Printb()
        End If
        If m_formFormVariablePrincipalPayment.tmp_Schedule Is Nothing Then
            MenuItem35.Enabled = False
        Else
            MenuItem35.Enabled = m_formFormVariablePrincipalPayment.Printb()
        End If
        If m_formFormExtraPrincipalPayment.tmp_Schedule Is Nothing Then
            MenuItem37.Enabled = False
        Else
            MenuItem37.Enabled = m_formFormExtraPrincipalPayment.Printb()
        End If
    End Sub


End Class
