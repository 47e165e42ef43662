Imports VelleDex

''' <summary>
''' Options &gt; Company Data: the texts put on reports, each with a check box saying whether it
''' is shown. They are read with CCompanyData.LoadData and written with SaveData on OK.
''' </summary>
Public Class FormCompany
    Inherits Form

    ''' <summary>
    ''' Filled by LoadData in the constructor and written back by SaveData only when OK is clicked.
    ''' </summary>
    Private m_CompanyData As New CCompanyData

    ''' <summary>
    ''' These field initializers run before the constructor body, placing rows 0 to 3 at tops 12,
    ''' 39, 66 and 93.
    ''' </summary>
    Friend txtCompany As TextBox = AddRow("Company", 0)
    Friend txtPrepareby As TextBox = AddRow("Prepared by", 1)
    Friend txtBorrower As TextBox = AddRow("Borrower", 2)
    Friend txtComment As TextBox = AddRow("Comment", 3)
    ''' <summary>
    ''' WithEvents is what lets btnOK_Click use Handles btnOK.Click.
    ''' </summary>
    Friend WithEvents btnOK As New Button
    Friend btnCancel As New Button

    Public Sub New()
        Text = "Company Data"
        ClientSize = New Size(420, 160)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ' The buttons sit at 125, below the last row, which ends at 113.
        btnOK.SetBounds(252, 125, 75, 23)
        btnOK.Text = "OK"
        btnCancel.SetBounds(333, 125, 75, 23)
        btnCancel.Text = "Cancel"
        ' Cancel closes the dialog without saving. OK has no DialogResult of its own, so its
        ' handler saves first and then closes the dialog.
        btnCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {btnOK, btnCancel})
        ' Pressing Enter runs btnOK_Click, so it saves.
        AcceptButton = btnOK
        CancelButton = btnCancel

        ' The stored values must be loaded before the boxes and check boxes are filled from them.
        m_CompanyData.LoadData()
        txtCompany.Text = m_CompanyData.Company
        txtPrepareby.Text = m_CompanyData.Prepareby
        txtBorrower.Text = m_CompanyData.Borrower
        txtComment.Text = m_CompanyData.Comment
        Check(txtCompany).Checked = m_CompanyData.bCompany
        Check(txtPrepareby).Checked = m_CompanyData.bPrepareby
        Check(txtBorrower).Checked = m_CompanyData.bBorrower
        Check(txtComment).Checked = m_CompanyData.bComment
    End Sub

    ''' <summary>The check box "show on reports" that stands before a text box.</summary>
    Friend Function Check(ByVal Box As TextBox) As CheckBox
        ' This works only on boxes made by AddRow, whose Tag holds their check box; any other box
        ' gives Nothing or a failed cast.
        Return CType(Box.Tag, CheckBox)
    End Function

    Private Function AddRow(ByVal Caption As String, ByVal Row As Integer) As TextBox
        Dim a_Check As New CheckBox
        Dim a_Box As New TextBox
        ' Each row is 27 pixels below the one before it, with the check box at the left and the
        ' text box at 128.
        a_Check.SetBounds(12, 12 + Row * 27, 110, 20)
        a_Check.Text = Caption
        a_Box.SetBounds(128, 12 + Row * 27, 280, 20)
        ' The text box keeps its check box in Tag; this is the link that Check follows.
        a_Box.Tag = a_Check
        Controls.AddRange(New Control() {a_Check, a_Box})
        Return a_Box
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        m_CompanyData.Company = txtCompany.Text
        m_CompanyData.Prepareby = txtPrepareby.Text
        m_CompanyData.Borrower = txtBorrower.Text
        m_CompanyData.Comment = txtComment.Text
        m_CompanyData.bCompany = Check(txtCompany).Checked
        m_CompanyData.bPrepareby = Check(txtPrepareby).Checked
        m_CompanyData.bBorrower = Check(txtBorrower).Checked
        m_CompanyData.bComment = Check(txtComment).Checked
        ' Every field is copied back before SaveData, so unchecked texts are still saved, only
        ' with their flag cleared.
        m_CompanyData.SaveData()
        ' Setting DialogResult closes the modal dialog with OK.
        DialogResult = DialogResult.OK
    End Sub

End Class
