Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports VelleDex.DocumentType
Imports VelleDex
Imports ElbeZa.EA.Common
Imports ElbeZa.EA.Common.ApplicationResources
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Threading


Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Implements VelleDex.IMRUClient


#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem_File = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.MenuItem27 = New System.Windows.Forms.MenuItem
        Me.MenuItem28 = New System.Windows.Forms.MenuItem
        Me.MenuItem33 = New System.Windows.Forms.MenuItem
        Me.MenuItem36 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem29 = New System.Windows.Forms.MenuItem
        Me.MenuItem30 = New System.Windows.Forms.MenuItem
        Me.MenuItem34 = New System.Windows.Forms.MenuItem
        Me.MenuItem38 = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.MenuItem25 = New System.Windows.Forms.MenuItem
        Me.MenuItem26 = New System.Windows.Forms.MenuItem
        Me.MenuItem31 = New System.Windows.Forms.MenuItem
        Me.MenuItem32 = New System.Windows.Forms.MenuItem
        Me.MenuItem35 = New System.Windows.Forms.MenuItem
        Me.MenuItem37 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem39 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Edit = New System.Windows.Forms.MenuItem
        Me.MenuItem_View = New System.Windows.Forms.MenuItem
        Me.MenuItem_View_Toolbars = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Start = New System.Windows.Forms.MenuItem
        Me.MenuItem_Start_Regular = New System.Windows.Forms.MenuItem
        Me.MenuItem_Start_Bi = New System.Windows.Forms.MenuItem
        Me.MenuItem_Start_Balloon = New System.Windows.Forms.MenuItem
        Me.MenuItem_Start_Interest = New System.Windows.Forms.MenuItem
        Me.MenuItem_Start_Extra = New System.Windows.Forms.MenuItem
        Me.MenuItem_Start_Variable = New System.Windows.Forms.MenuItem
        Me.MenuItem_Start_Quick = New System.Windows.Forms.MenuItem
        Me.MenuItem_Options = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem_Help = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem40 = New System.Windows.Forms.MenuItem
        Me.MenuItem42 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem41 = New System.Windows.Forms.MenuItem
        Me.mnuTechSupport = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton10 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton12 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton13 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton14 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton11 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton16 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton15 = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_File, Me.MenuItem_Edit, Me.MenuItem_View, Me.MenuItem_Start, Me.MenuItem_Options, Me.MenuItem_Help})
        '
        'MenuItem_File
        '
        Me.MenuItem_File.Index = 0
        Me.MenuItem_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem2, Me.MenuItem3, Me.MenuItem4, Me.MenuItem5, Me.MenuItem6, Me.MenuItem14, Me.MenuItem15, Me.MenuItem12, Me.MenuItem13, Me.MenuItem16, Me.MenuItem24, Me.MenuItem18, Me.MenuItem39, Me.MenuItem19, Me.MenuItem17})
        Me.MenuItem_File.Text = "&File"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 0
        Me.MenuItem2.Text = "New"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "&Open"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "&Save"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "Save &As..."
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 4
        Me.MenuItem6.Text = "-"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 5
        Me.MenuItem14.Text = "Page Setup..."
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 6
        Me.MenuItem15.Text = "-"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 7
        Me.MenuItem12.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem22, Me.MenuItem23, Me.MenuItem27, Me.MenuItem28, Me.MenuItem33, Me.MenuItem36})
        Me.MenuItem12.Text = "&Print..."
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 0
        Me.MenuItem22.Text = "Regular Schedule ..."
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 1
        Me.MenuItem23.Text = "Balloon Schedule ..."
        '
        'MenuItem27
        '
        Me.MenuItem27.Index = 2
        Me.MenuItem27.Text = "BiWeekly Schedule ..."
        '
        'MenuItem28
        '
        Me.MenuItem28.Index = 3
        Me.MenuItem28.Text = "InterestOnly Schedule ..."
        '
        'MenuItem33
        '
        Me.MenuItem33.Index = 4
        Me.MenuItem33.Text = "Variable Principal Schedule ..."
        '
        'MenuItem36
        '
        Me.MenuItem36.Index = 5
        Me.MenuItem36.Text = "Extra Principal Schedule ..."
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 8
        Me.MenuItem13.Text = "Print &Setup..."
        Me.MenuItem13.Visible = False
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 9
        Me.MenuItem16.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem20, Me.MenuItem21, Me.MenuItem29, Me.MenuItem30, Me.MenuItem34, Me.MenuItem38})
        Me.MenuItem16.Text = "Print P&review..."
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 0
        Me.MenuItem20.Text = "Regular Schedule"
        '
        'MenuItem21
        '
        Me.MenuItem21.Index = 1
        Me.MenuItem21.Text = "Balloon Schedule"
        '
        'MenuItem29
        '
        Me.MenuItem29.Index = 2
        Me.MenuItem29.Text = "BiWeekly Schedule"
        '
        'MenuItem30
        '
        Me.MenuItem30.Index = 3
        Me.MenuItem30.Text = "InterestOnly Schedule"
        '
        'MenuItem34
        '
        Me.MenuItem34.Index = 4
        Me.MenuItem34.Text = "Variable Principal Schedule"
        '
        'MenuItem38
        '
        Me.MenuItem38.Index = 5
        Me.MenuItem38.Text = "Extra Principal Schedule"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 10
        Me.MenuItem24.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem25, Me.MenuItem26, Me.MenuItem31, Me.MenuItem32, Me.MenuItem35, Me.MenuItem37})
        Me.MenuItem24.Text = "Export Schedule"
        '
        'MenuItem25
        '
        Me.MenuItem25.Index = 0
        Me.MenuItem25.Text = "Regular Schedule ..."
        '
        'MenuItem26
        '
        Me.MenuItem26.Index = 1
        Me.MenuItem26.Text = "Balloon Schedule ..."
        '
        'MenuItem31
        '
        Me.MenuItem31.Index = 2
        Me.MenuItem31.Text = "BiWeekly Schedule ..."
        '
        'MenuItem32
        '
        Me.MenuItem32.Index = 3
        Me.MenuItem32.Text = "InterestOnly Schedule ..."
        '
        'MenuItem35
        '
        Me.MenuItem35.Index = 4
        Me.MenuItem35.Text = "Variable Principal Schedule ..."
        '
        'MenuItem37
        '
        Me.MenuItem37.Index = 5
        Me.MenuItem37.Text = "Extra Principal Schedule ..."
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 11
        Me.MenuItem18.Text = "-"
        '
        'MenuItem39
        '
        Me.MenuItem39.Index = 12
        Me.MenuItem39.Text = "Recent Files"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 13
        Me.MenuItem19.Text = "-"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 14
        Me.MenuItem17.Text = "E&xit"
        '
        'MenuItem_Edit
        '
        Me.MenuItem_Edit.Index = 1
        Me.MenuItem_Edit.Text = "&Edit"
        Me.MenuItem_Edit.Visible = False
        '
        'MenuItem_View
        '
        Me.MenuItem_View.Index = 2
        Me.MenuItem_View.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_View_Toolbars, Me.MenuItem1})
        Me.MenuItem_View.Text = "&View"
        Me.MenuItem_View.Visible = False
        '
        'MenuItem_View_Toolbars
        '
        Me.MenuItem_View_Toolbars.Index = 0
        Me.MenuItem_View_Toolbars.Text = "ToolBars"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "StatusBar"
        '
        'MenuItem_Start
        '
        Me.MenuItem_Start.Index = 3
        Me.MenuItem_Start.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem_Start_Regular, Me.MenuItem_Start_Bi, Me.MenuItem_Start_Balloon, Me.MenuItem_Start_Interest, Me.MenuItem_Start_Extra, Me.MenuItem_Start_Variable, Me.MenuItem_Start_Quick})
        Me.MenuItem_Start.Text = "&Start"
        '
        'MenuItem_Start_Regular
        '
        Me.MenuItem_Start_Regular.Index = 0
        Me.MenuItem_Start_Regular.Text = "Regular Amortization"
        '
        'MenuItem_Start_Bi
        '
        Me.MenuItem_Start_Bi.Index = 1
        Me.MenuItem_Start_Bi.Text = "Bi-weekly"
        '
        'MenuItem_Start_Balloon
        '
        Me.MenuItem_Start_Balloon.Index = 2
        Me.MenuItem_Start_Balloon.Text = "Balloon Payment"
        '
        'MenuItem_Start_Interest
        '
        Me.MenuItem_Start_Interest.Index = 3
        Me.MenuItem_Start_Interest.Text = "Interest Only Loan"
        '
        'MenuItem_Start_Extra
        '
        Me.MenuItem_Start_Extra.Index = 4
        Me.MenuItem_Start_Extra.Text = "Extra Principal Payment Loan"
        '
        'MenuItem_Start_Variable
        '
        Me.MenuItem_Start_Variable.Index = 5
        Me.MenuItem_Start_Variable.Text = "Variable Principal Payment Loan"
        '
        'MenuItem_Start_Quick
        '
        Me.MenuItem_Start_Quick.Index = 6
        Me.MenuItem_Start_Quick.Text = "Quick Calculation"
        '
        'MenuItem_Options
        '
        Me.MenuItem_Options.Index = 4
        Me.MenuItem_Options.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem11})
        Me.MenuItem_Options.Text = "&Options"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 0
        Me.MenuItem11.Text = "&Company Data"
        '
        'MenuItem_Help
        '
        Me.MenuItem_Help.Index = 5
        Me.MenuItem_Help.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem7, Me.MenuItem40, Me.MenuItem42, Me.MenuItem8, Me.MenuItem41, Me.mnuTechSupport, Me.MenuItem9, Me.MenuItem10})
        Me.MenuItem_Help.Text = "&Help"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 0
        Me.MenuItem7.Text = "&How Do I"
        '
        'MenuItem40
        '
        Me.MenuItem40.Index = 1
        Me.MenuItem40.Text = "PDF &Manual"
        '
        'MenuItem42
        '
        Me.MenuItem42.Index = 2
        Me.MenuItem42.Text = "-"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 3
        Me.MenuItem8.Text = "&Activate"
        '
        'MenuItem41
        '
        Me.MenuItem41.Index = 4
        Me.MenuItem41.Text = "Download &Update"
        '
        'mnuTechSupport
        '
        Me.mnuTechSupport.Index = 5
        Me.mnuTechSupport.Text = "Sample Vendor Support Center"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 6
        Me.MenuItem9.Text = "-"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 7
        Me.MenuItem10.Text = "&About Easy Amortization"
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.ToolBarButton10, Me.ToolBarButton12, Me.ToolBarButton13, Me.ToolBarButton14, Me.ToolBarButton11, Me.ToolBarButton5, Me.ToolBarButton1, Me.ToolBarButton2, Me.ToolBarButton4, Me.ToolBarButton3, Me.ToolBarButton6, Me.ToolBarButton9, Me.ToolBarButton7, Me.ToolBarButton8, Me.ToolBarButton16, Me.ToolBarButton15})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(32, 32)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(662, 44)
        Me.ToolBar1.TabIndex = 0
        '
        'ToolBarButton10
        '
        Me.ToolBarButton10.ImageIndex = 11
        Me.ToolBarButton10.Name = "ToolBarButton10"
        Me.ToolBarButton10.Tag = "1"
        Me.ToolBarButton10.ToolTipText = "New"
        '
        'ToolBarButton12
        '
        Me.ToolBarButton12.ImageIndex = 10
        Me.ToolBarButton12.Name = "ToolBarButton12"
        Me.ToolBarButton12.Tag = "2"
        Me.ToolBarButton12.ToolTipText = "Open"
        '
        'ToolBarButton13
        '
        Me.ToolBarButton13.ImageIndex = 8
        Me.ToolBarButton13.Name = "ToolBarButton13"
        Me.ToolBarButton13.Tag = "3"
        Me.ToolBarButton13.ToolTipText = "Save"
        '
        'ToolBarButton14
        '
        Me.ToolBarButton14.ImageIndex = 9
        Me.ToolBarButton14.Name = "ToolBarButton14"
        Me.ToolBarButton14.Tag = "4"
        Me.ToolBarButton14.ToolTipText = "Print"
        Me.ToolBarButton14.Visible = False
        '
        'ToolBarButton11
        '
        Me.ToolBarButton11.Name = "ToolBarButton11"
        Me.ToolBarButton11.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.ImageIndex = 6
        Me.ToolBarButton5.Name = "ToolBarButton5"
        Me.ToolBarButton5.Tag = "5"
        Me.ToolBarButton5.ToolTipText = "Regular"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 0
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Tag = "6"
        Me.ToolBarButton1.ToolTipText = "Balloon"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 1
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Tag = "7"
        Me.ToolBarButton2.ToolTipText = "BiWeekly"
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.ImageIndex = 4
        Me.ToolBarButton4.Name = "ToolBarButton4"
        Me.ToolBarButton4.Tag = "8"
        Me.ToolBarButton4.ToolTipText = "Interest Only"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.ImageIndex = 2
        Me.ToolBarButton3.Name = "ToolBarButton3"
        Me.ToolBarButton3.Tag = "9"
        Me.ToolBarButton3.ToolTipText = "Extra Principal"
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 7
        Me.ToolBarButton6.Name = "ToolBarButton6"
        Me.ToolBarButton6.Tag = "10"
        Me.ToolBarButton6.ToolTipText = "Variable Principal"
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.Name = "ToolBarButton9"
        Me.ToolBarButton9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.ImageIndex = 5
        Me.ToolBarButton7.Name = "ToolBarButton7"
        Me.ToolBarButton7.Tag = "11"
        Me.ToolBarButton7.ToolTipText = "Quick"
        '
        'ToolBarButton8
        '
        Me.ToolBarButton8.ImageIndex = 3
        Me.ToolBarButton8.Name = "ToolBarButton8"
        Me.ToolBarButton8.Tag = "12"
        Me.ToolBarButton8.ToolTipText = "Help"
        '
        'ToolBarButton16
        '
        Me.ToolBarButton16.Name = "ToolBarButton16"
        Me.ToolBarButton16.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton16.Tag = ""
        '
        'ToolBarButton15
        '
        Me.ToolBarButton15.ImageIndex = 12
        Me.ToolBarButton15.Name = "ToolBarButton15"
        Me.ToolBarButton15.Tag = "13"
        Me.ToolBarButton15.ToolTipText = "Exit"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 553)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(662, 22)
        Me.StatusBar1.TabIndex = 1
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 635
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Alignment = System.Windows.Forms.HorizontalAlignment.Right
        Me.StatusBarPanel2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 10
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 48)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(664, 504)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 5000
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(662, 575)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.ToolBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(672, 632)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Easy Amortization"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    ''' <summary>
    ''' Removes every table by repeatedly taking index 0, because each removal shifts the rest down
    ''' and shrinks the count. The count is read once before the loop for the same reason. A DataSet
    ''' that is Nothing or already empty leaves this with nothing to do.
    ''' </summary>
    Private Sub ClearDataSet()
        Dim nNum As Short
        Dim i As Short

        If m_DataSet Is Nothing Then
            Exit Sub
        End If

        nNum = m_DataSet.Tables.Count
        For i = 0 To nNum - 1
            m_DataSet.Tables.RemoveAt(0)
        Next
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim ex As Exception
        ' On failure the cursor is restored before the message box opens, so the box does not
        ' appear under a wait cursor. Finally restores it again on the success path.
        Try
            Cursor.Current = Cursors.WaitCursor
            OnActivate("")
        Catch ex
            Cursor.Current = Cursors.Default
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Start &gt; Regular Amortization. m_formregular must be assigned before that menu item is
    ''' used.
    ''' </summary>
    Private Sub MenuItem_Start_Regular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Start_Regular.Click
        ' Any result other than OK clears the form's Changed flag, so a cancelled edit is not
        ' treated as pending.
        If m_formregular.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            m_formregular.Changed = False
        End If
    End Sub

    Private Sub MenuItem_View_Toolbars_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_View_Toolbars.Click
    End Sub

    ''' <summary>
    ''' Start &gt; Balloon Payment. As with the regular form, any result other than OK clears
    ''' Changed.
    ''' </summary>
    Private Sub MenuItem_Start_Balloon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Start_Balloon.Click
        If m_formballoon.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            m_formballoon.Changed = False
        End If
    End Sub
End Class
