Imports VelleDex

''' <summary>
''' What the seven calculators share: captioned input rows, number boxes that take digits only and
''' format themselves by the mask in their Tag (Form3's Fmt_T_B and UnFmt_T_B), and the Calculate,
''' OK and Cancel buttons.
''' </summary>
Public MustInherit Class FormInputs
    Inherits Form3

    Protected Const MoneyMask As String = "$#,##0.00;($#,##0.00)"
    Protected Const RateMask As String = "0.000%"
    Protected Const CountMask As String = "0"

    ''' <summary>Set by a calculation; Form1 clears it when the dialog ends other than with OK.</summary>
    Public Changed As Boolean = False

    Friend WithEvents btnCalculate As New Button
    Friend btnOK As New Button
    Friend btnCancel As New Button
    Private m_Top As Integer = 12

    Protected Sub New(ByVal Title As String, ByVal Width As Integer, ByVal Height As Integer)
        MyBase.New()
        Text = Title
        ClientSize = New Size(Width, Height)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        btnCalculate.Text = "&Calculate"
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Dim a_Buttons() As Button = {btnCalculate, btnOK, btnCancel}
        For i As Integer = 0 To a_Buttons.Length - 1
            a_Buttons(i).SetBounds(12 + i * 81, Height - 35, 75, 23)
            a_Buttons(i).TabIndex = 100 + i
        Next
        Controls.AddRange(a_Buttons)
        AcceptButton = btnCalculate
        CancelButton = btnCancel
    End Sub

    ''' <summary>Reads the inputs, calculates and shows the answer.</summary>
    Protected MustOverride Sub Calculate()

    Private Sub btnCalculate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCalculate.Click
        Calculate()
    End Sub

    ''' <summary>A number box formatted by Mask.</summary>
    Protected Function AddBox(ByVal Caption As String, ByVal Mask As String) As TextBox
        Dim a_Box As New TextBox
        a_Box.Tag = Mask
        a_Box.TextAlign = HorizontalAlignment.Right
        AddHandler a_Box.KeyPress, AddressOf Box_KeyPress
        AddHandler a_Box.Leave, AddressOf Box_Leave
        AddRow(Caption, a_Box)
        Return a_Box
    End Function

    Protected Function AddList(ByVal Caption As String, ByVal ParamArray Items() As String) As ComboBox
        Dim a_List As New ComboBox
        a_List.DropDownStyle = ComboBoxStyle.DropDownList
        a_List.Items.AddRange(Items)
        a_List.SelectedIndex = 0
        AddRow(Caption, a_List)
        Return a_List
    End Function

    Protected Function AddDate(ByVal Caption As String) As DateTimePicker
        Dim a_Date As New DateTimePicker
        a_Date.Format = DateTimePickerFormat.Short
        AddRow(Caption, a_Date)
        Return a_Date
    End Function

    Private Sub AddRow(ByVal Caption As String, ByVal Input As Control)
        Dim a_Label As New Label
        a_Label.SetBounds(12, m_Top + 3, 170, 20)
        a_Label.Text = Caption
        Input.SetBounds(185, m_Top, 140, 20)
        Controls.AddRange(New Control() {a_Label, Input})
        m_Top += 27
    End Sub

    ''' <summary>A box's value; a rate typed as a plain number is a percent, so 6.5 is 0.065.</summary>
    Protected Function BoxValue(ByVal Box As TextBox) As Decimal
        Dim a_Value As Decimal = CDec(UnFmt_T_B(Box))
        If CStr(Box.Tag) = RateMask And Box.Text.IndexOf("%") < 0 Then a_Value /= 100
        Return a_Value
    End Function

    ''' <summary>A count box's value; a negative one counts as none.</summary>
    Protected Function BoxCount(ByVal Box As TextBox) As UInteger
        Return CUInt(Math.Max(0D, BoxValue(Box)))
    End Function

    Protected Sub SetBox(ByVal Box As TextBox, ByVal Value As Decimal)
        Box.Text = Value.ToString
        Box.Text = Fmt_T_B(Box)
    End Sub

    ''' <summary>Puts the company texts that the company data shows on reports into the loan.</summary>
    Protected Sub PutCompany(ByVal Loan As CRegular_Amortization)
        LoadCompany()
        Loan.Company = m_Company
        Loan.PrepareBy = m_PreparedBy
        Loan.Borrower = m_Borrower
        Loan.Comment = m_Comment
    End Sub

    Private Sub Box_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If CkKeyPressNumeric(CType(AscW(e.KeyChar), Keys), CType(sender, TextBox)) = Keys.None Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>A box left with a plain number shows it formatted.</summary>
    Private Sub Box_Leave(ByVal sender As Object, ByVal e As EventArgs)
        Dim a_Box As TextBox = CType(sender, TextBox)
        Dim a_Value As Decimal
        If Decimal.TryParse(a_Box.Text, a_Value) Then SetBox(a_Box, BoxValue(a_Box))
    End Sub

End Class
