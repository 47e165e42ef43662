''' <summary>
''' Help &gt; About: the product's name and version.
''' </summary>
Public Class About
    Inherits Form

    Friend lblProduct As New Label
    Friend WithEvents btnOK As New Button

    Public Sub New()
        Text = "About Easy Amortization"
        ClientSize = New Size(280, 100)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        lblProduct.SetBounds(12, 12, 256, 40)
        lblProduct.Text = "Easy Amortization" & vbNewLine & "Version " & Application.ProductVersion
        btnOK.SetBounds(193, 65, 75, 23)
        btnOK.Text = "OK"
        ' Setting DialogResult makes a click close the dialog with OK when it is shown modally
        ' through ShowDialog.
        btnOK.DialogResult = DialogResult.OK
        Controls.AddRange(New Control() {lblProduct, btnOK})
        ' Making the one button both the accept and the cancel button lets Enter and Esc close the
        ' dialog the same way, with OK.
        AcceptButton = btnOK
        CancelButton = btnOK
    End Sub

End Class
