' Stand-in for the vendor's activation dialog (EasyEA). No code is accepted, so the licence never
' changes and NeedRefresh stays False.
Public Class CodeSetup
    Inherits Form

    Friend WithEvents txtCode As New TextBox
    Friend WithEvents btnOK As New Button
    Private m_NeedRefresh As Boolean = False

    Public Sub New()
        Text = "Activate"
        ClientSize = New Size(300, 80)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        txtCode.SetBounds(10, 12, 280, 20)
        btnOK.SetBounds(215, 45, 75, 23)
        btnOK.Text = "OK"
        Controls.AddRange(New Control() {txtCode, btnOK})
        AcceptButton = btnOK
    End Sub

    Public ReadOnly Property NeedRefresh() As Boolean
        Get
            Return m_NeedRefresh
        End Get
    End Property

    ''' <summary>Refuses every code.</summary>
    Public Sub ImportSetupCode(ByVal Code As String)
        m_NeedRefresh = False
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ImportSetupCode(txtCode.Text)
        Close()
    End Sub

End Class
