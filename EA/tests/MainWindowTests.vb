Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Windows.Forms

''' <summary>
''' Each test that calls StartMainWindow clears the saved settings first, and the base class
''' restores the user's own after the test.
''' </summary>
Public Class MainWindowTests
    Inherits KeepsUserSettings

    ''' <summary>
    ''' Several tests overwrite this one temp file; test parallelization is disabled for the whole
    ''' assembly, so no two tests write it at once.
    ''' </summary>
    Private ReadOnly m_File As String = IO.Path.Combine(IO.Path.GetTempPath, "ea-test.EAW")

    <Fact>
    Public Sub TheWindowStartsWithItsMenusPicturesAndTheLicenceMessage()
        Using a_Main As EA.Form1 = StartMainWindow()
            Assert.Equal("Easy Amortization", a_Main.Text)
            Assert.Equal({"&File", "&Edit", "&View", "&Start", "&Options", "&Help"}, a_Main.MainMenu1.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
            Assert.Equal(13, a_Main.ImageList1.Images.Count)
            Assert.Equal(New Drawing.Size(664, 504), a_Main.PictureBox1.Image.Size)
            Assert.Equal("Not activated: no licence service is available.", a_Main.StatusBarPanel1.Text)
            ' The recent-files menu starts disabled because StartMainWindow deleted the saved
            ' list.
            Assert.False(a_Main.MenuItem39.Enabled)
        End Using
    End Sub

    ''' <summary>Each calculator worked out through its dialog.</summary>
    Private Shared Function CalculateAll(ByVal Main As EA.Form1) As List(Of Form)
        Dim a_Forms As New List(Of Form)
        ' Each calculator is reached through the main window's private field of that name, so
        ' these are the same forms the window saves and loads. The quick calculator is not a
        ' FormSchedule, so its three boxes are typed and calculated by hand.
        For Each a_Name As String In {"m_formregular", "m_formballoon", "m_formBiweek", "m_formInterestOnly", "m_formFormExtraPrincipalPayment", "m_formFormVariablePrincipalPayment"}
            a_Forms.Add(Calculated(Field(Of EA.FormSchedule)(Main, a_Name)))
        Next
        Dim a_Quick As EA.FormQuick = Field(Of EA.FormQuick)(Main, "m_formFormQuick")
        Type(a_Quick.txtPrincipal, "10000", a_Quick.txtRate, "12", a_Quick.txtTerm, "1")
        Click(a_Quick.btnCalculate)
        a_Forms.Add(a_Quick)
        Return a_Forms
    End Function

    <Fact>
    Public Sub AFileSavedOpensAgainFromRecentFilesWithEveryCalculator()
        Using a_Main As EA.Form1 = StartMainWindow()
            ' Takes a snapshot of every calculator's shown text before saving. New (MenuItem2)
            ' then empties the calculators, which the cleared schedule confirms.
            Dim a_Before As List(Of String) = CalculateAll(a_Main).Select(Function(f) Shown(f)).ToList
            CallHidden(a_Main, "SaveData", m_File)
            a_Main.MenuItem2.PerformClick()
            Assert.Null(Field(Of EA.FormRegular)(a_Main, "m_formregular").tmp_Schedule)

            ' The first recent-files entry is the file just saved; clicking it must restore every
            ' calculator exactly as it was.
            a_Main.MenuItem39.MenuItems(0).PerformClick()

            Dim a_Quick As EA.FormQuick = Field(Of EA.FormQuick)(a_Main, "m_formFormQuick")
            a_Quick.Show()
            Dim a_After As New List(Of String)
            For Each a_Name As String In {"m_formregular", "m_formballoon", "m_formBiweek", "m_formInterestOnly", "m_formFormExtraPrincipalPayment", "m_formFormVariablePrincipalPayment", "m_formFormQuick"}
                a_After.Add(Shown(Field(Of Form)(a_Main, a_Name)))
            Next
            a_Quick.Hide()
            Assert.Equal(a_Before, a_After)
            ' The regular calculator comes first, and its level payment for the shared loan is
            ' 888.49.
            Assert.Contains("$888.49", a_After(0))
        End Using
    End Sub

    <Fact>
    Public Sub SaveAfterNewAsksForANameAndSaveAfterSaveAsWritesTheFileItChose()
        Dim a_Other As String = IO.Path.Combine(IO.Path.GetTempPath, "ea-other.EAW")
        IO.File.Delete(a_Other)
        Using a_Main As EA.Form1 = StartMainWindow()
            ' Saving and then opening the same file makes it the window's current file. Its text
            ' is kept to show it is not overwritten later.
            CallHidden(a_Main, "SaveData", m_File)
            CallHidden(a_Main, "GetData", m_File)
            Dim a_Opened As String = IO.File.ReadAllText(m_File)
            a_Main.MenuItem2.PerformClick()
            Calculated(Field(Of EA.FormRegular)(a_Main, "m_formregular"))
            a_Main.SaveFileDialog1.FileName = a_Other
            ' After New the window has no file, so Save opens the save dialog, which is the one
            ' window seen. Accepting it uses the name set beforehand, and the earlier file is left
            ' alone.
            Assert.Single(CloseBoxes(Sub() a_Main.MenuItem4.PerformClick(), Sub(f) CType(f.AcceptButton, Button).PerformClick()))
            Assert.Equal(a_Opened, IO.File.ReadAllText(m_File))

            IO.File.Delete(a_Other)
            ' Save now writes to the file that Save As chose, with no dialog. Deleting that file
            ' first shows that the save recreated it.
            Assert.Empty(CloseBoxes(Sub() a_Main.MenuItem4.PerformClick()))
            Assert.True(IO.File.Exists(a_Other))
        End Using
    End Sub

    <Fact>
    Public Sub ASaveThatCannotBeWrittenSaysWhyAndKeepsTheChanges()
        Using a_Main As EA.Form1 = StartMainWindow()
            Dim a_Regular As EA.FormRegular = Calculated(Field(Of EA.FormRegular)(a_Main, "m_formregular"))
            ' Yes to the prompt to save, then Save As into a folder that is not there.
            a_Main.SaveFileDialog1.FileName = IO.Path.Combine(IO.Path.GetTempPath, "no-such-folder", "ea-test.EAW")
            ' The first window is the save prompt, answered Yes. The save dialog then points into
            ' a folder that does not exist, and the last message names that folder.
            Dim a_Shown As List(Of String) = CloseBoxes(Sub() a_Main.MenuItem2.PerformClick(), Sub(f) If f.Text = "Warning" Then f.DialogResult = DialogResult.Yes Else If f.AcceptButton IsNot Nothing Then CType(f.AcceptButton, Button).PerformClick())
            Assert.Equal("Do you want to save the changes?", a_Shown(0))
            Assert.Contains("no-such-folder", a_Shown.Last)
            ' The failed save stops New from going ahead, so the calculator is still the same
            ' object with its schedule.
            Assert.Same(a_Regular, Field(Of EA.FormRegular)(a_Main, "m_formregular"))
        End Using
    End Sub

    <Fact>
    Public Sub TheToolbarsNewOpenAndCloseAskToSaveChangesFirst()
        Using a_Main As EA.Form1 = StartMainWindow()
            Dim a_Regular As EA.FormRegular = Calculated(Field(Of EA.FormRegular)(a_Main, "m_formregular"))
            For Each a_Button As ToolBarButton In {a_Main.ToolBarButton10, a_Main.ToolBarButton12, a_Main.ToolBarButton15}
                ' ToolBar buttons cannot be clicked directly, so the private handler is called
                ' with each button. Cancel on the prompt must leave the calculator and the window
                ' untouched.
                Assert.Equal({"Do you want to save the changes?"}, CloseBoxes(Sub() CallHidden(a_Main, "ToolBar1_ButtonClick", a_Main.ToolBar1, New ToolBarButtonClickEventArgs(a_Button)),
                                                                             Sub(f) f.DialogResult = DialogResult.Cancel))
            Next
            Assert.Same(a_Regular, Field(Of EA.FormRegular)(a_Main, "m_formregular"))
            Assert.True(a_Main.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub AFileOfAnotherVersionOrAuthorIsRefusedAndChangesNothing()
        Using a_Main As EA.Form1 = StartMainWindow()
            Dim a_Regular As EA.FormRegular = Calculated(Field(Of EA.FormRegular)(a_Main, "m_formregular"))
            Dim a_Schedule As CSchedule = a_Regular.tmp_Schedule
            CallHidden(a_Main, "SaveData", m_File)
            Dim a_Text As String = IO.File.ReadAllText(m_File)
            ' Two altered copies of a good file are tried, one with a different version element
            ' and one with a different author element. Each must be refused as a whole.
            For Each a_Wrong As String In {a_Text.Replace(">7.0<", ">7.1<"), a_Text.Replace(">Alex Morgan<", ">Alex Example<")}
                IO.File.WriteAllText(m_File, a_Wrong)
                Dim a_Opened As Object = Nothing
                Assert.Equal({"File Format Error."}, CloseBoxes(Sub() a_Opened = CallHidden(a_Main, "GetData", m_File)))
                ' GetData returns False and the loaded schedule is still the same object. The
                ' window still has no current file, because none was ever opened.
                Assert.False(CBool(a_Opened))
                Assert.Same(a_Schedule, a_Regular.tmp_Schedule)
                Assert.Null(Field(Of String)(a_Main, "m_FileName"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RecentFilesAreNewestFirstEachOnceAndKept()
        Dim a_Other As String = IO.Path.Combine(IO.Path.GetTempPath, "ea-other.EAW")
        Using a_Main As EA.Form1 = StartMainWindow()
            ' Saving the first file again moves it to the top instead of adding a second entry,
            ' and the entries get &1 and &2 accelerators.
            For Each a_Name As String In {m_File, a_Other, m_File}
                CallHidden(a_Main, "SaveData", a_Name)
            Next
            Assert.Equal({"&1 " & m_File, "&2 " & a_Other}, a_Main.MenuItem39.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
        End Using
        ' This window is built without StartMainWindow, so the registry is kept; it reads back
        ' both entries and enables the menu.
        Using a_Again As New EA.Form1
            a_Again.Show()
            Assert.Equal(2, a_Again.MenuItem39.MenuItems.Count)
            Assert.True(a_Again.MenuItem39.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CompanyDataSavedByItsDialogGoesIntoTheNextCalculation()
        Using a_Main As EA.Form1 = StartMainWindow()
            ' The company dialog pairs each text box with a check box, and only checked fields
            ' reach later calculations. The borrower is typed but left unchecked, so it ends up
            ' empty.
            CloseBoxes(Sub() a_Main.MenuItem11.PerformClick(),
                       Sub(f)
                           Dim a_Company As EA.FormCompany = CType(f, EA.FormCompany)
                           a_Company.txtCompany.Text = "Acme Loans"
                           a_Company.Check(a_Company.txtCompany).Checked = True
                           a_Company.txtBorrower.Text = "Lee"
                           a_Company.btnOK.PerformClick()
                       End Sub)
            Dim a_Regular As EA.FormRegular = Calculated(Field(Of EA.FormRegular)(a_Main, "m_formregular"))
            Assert.Equal("Acme Loans", a_Regular.tmp_Regular_Amortization.Company)
            Assert.Equal("", a_Regular.tmp_Regular_Amortization.Borrower)
        End Using
    End Sub

    <Fact>
    Public Sub ActivateRefusesAndPrintAndExportStayDisabled()
        Using a_Main As EA.Form1 = StartMainWindow()
            Dim a_Regular As EA.FormRegular = Calculated(Field(Of EA.FormRegular)(a_Main, "m_formregular"))
            ' Any activation code is refused: the only window is the activation dialog itself, and
            ' printing and export stay unavailable.
            Assert.Equal({"Activate"}, CloseBoxes(Sub() a_Main.MenuItem8.PerformClick(),
                                                  Sub(f)
                                                      f.Controls(0).Text = "1234-5678-9012"
                                                      CType(f.AcceptButton, Button).PerformClick()
                                                  End Sub))
            Assert.False(a_Regular.Printb())
            ' Menu items get their Enabled state when their menu pops up, so the menus are opened
            ' before the items are read.
            Popup(a_Main.MenuItem12)
            Popup(a_Main.MenuItem24)
            Assert.False(a_Main.MenuItem22.Enabled)
            Assert.False(a_Main.MenuItem25.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PreviewIsEnabledForACalculatorWithAScheduleAndShowsIt()
        Using a_Main As EA.Form1 = StartMainWindow()
            Dim a_Regular As EA.FormRegular = Calculated(Field(Of EA.FormRegular)(a_Main, "m_formregular"))
            ' With a calculated schedule, opening this menu enables preview (MenuItem20) but
            ' leaves MenuItem21 disabled.
            Popup(a_Main.MenuItem16)
            Assert.True(a_Main.MenuItem20.Enabled)
            Assert.False(a_Main.MenuItem21.Enabled)

            Dim a_Report As ReportClass = Nothing
            Assert.Equal({"Print Preview"}, CloseBoxes(Sub() a_Main.MenuItem20.PerformClick(),
                                                         Sub(f) a_Report = CType(CType(f.Controls(0), CrystalReportViewer).ReportSource, ReportClass)))
            Assert.IsType(Of VelleDex.CRPRegular)(a_Report)
            Assert.Equal("$10,000.00", CType(a_Report.ReportDefinition.ReportObjects("txtPrincipal"), TextObject).Text)
            Assert.Equal("12.000%", CType(a_Report.ReportDefinition.ReportObjects("txtInterest"), TextObject).Text)
            Assert.Contains(a_Report.GetLines(), Function(l) l.Contains("12") And l.Contains("$0.00"))
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesAHeaderAndALinePerRowForAnActivatedCopyOnly()
        IO.File.Delete(m_File)
        ' This FormRegular is made on its own, outside the main window, and ExportTo writes
        ' nothing until Author is set.
        Dim a_Regular As EA.FormRegular = Calculated(New EA.FormRegular)
        a_Regular.ExportTo(m_File)
        Assert.False(IO.File.Exists(m_File))

        a_Regular.Author = "Jordan Sample"
        a_Regular.ExportTo(m_File)

        Dim a_Lines() As String = IO.File.ReadAllLines(m_File)
        ' The file has one quoted header line plus one line per payment, 1 + 12 = 13. The first
        ' row's interest is 1% of 10,000, which is 100, and its date uses the current culture's
        ' short format.
        Assert.Equal(13, a_Lines.Length)
        Assert.Equal("""No."",""Date"",""Payment"",""Interest"",""Principal"",""Rate"",""Balance""", a_Lines(0))
        Assert.StartsWith("""1"",""" & New Date(2027, 1, 15).ToShortDateString & """,""$888.49"",""$100.00""", a_Lines(1))
    End Sub

    <Fact>
    Public Sub TheHelpMenuOpensWhatItsItemsName()
        Using a_Main As EA.Form1 = StartMainWindow()
            Dim a_About As String = Nothing
            ' Each Help item opens exactly one window. MenuItem40 reports a missing manual,
            ' MenuItem41 asks about updates and is answered No, and MenuItem10 is the About box,
            ' whose first control holds the name and version.
            Assert.Single(CloseBoxes(Sub() a_Main.MenuItem7.PerformClick()))
            Assert.EndsWith("EAW.pdf file not found.", CloseBoxes(Sub() a_Main.MenuItem40.PerformClick()).Single)
            Assert.StartsWith("To download update", CloseBoxes(Sub() a_Main.MenuItem41.PerformClick(), Sub(f) f.DialogResult = DialogResult.No).Single)
            Assert.Equal({"About Easy Amortization"}, CloseBoxes(Sub() a_Main.MenuItem10.PerformClick(), Sub(f) a_About = f.Controls(0).Text))
            Assert.Equal("Easy Amortization" & vbNewLine & "Version 7.0", a_About)
        End Using
    End Sub

End Class
