Imports System.Reflection
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>What the tests need to drive the program as a user would.</summary>
Friend Module Harness

    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>
    ''' Runs Action and closes each window it opens, which would otherwise wait for a click,
    ''' after handing it to Inspect; returns the texts the windows showed.
    ''' </summary>
    Function CloseBoxes(ByVal Action As Action, Optional ByVal Inspect As Action(Of Form) = Nothing) As List(Of String)
        Dim a_Shown As New List(Of String)
        Dim a_Before As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList
        Using a_Timer As New Timer
            a_Timer.Interval = 100
            AddHandler a_Timer.Tick, Sub()
                                         For Each a_Form As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible And Not a_Before.Contains(f)).ToList
                                             Dim a_Text As FieldInfo = a_Form.GetType.GetField("msgbox_text", Hidden)
                                             a_Shown.Add(If(a_Text Is Nothing, a_Form.Text, CStr(a_Text.GetValue(a_Form))))
                                             If Inspect IsNot Nothing Then Inspect(a_Form)
                                             a_Form.Close()
                                         Next
                                     End Sub
            a_Timer.Start()
            Action()
        End Using
        Return a_Shown
    End Function

    ''' <summary>A field of an object that the program keeps to itself.</summary>
    Function Field(Of T)(ByVal Owner As Object, ByVal Name As String) As T
        Return CType(Owner.GetType.GetField(Name, Hidden).GetValue(Owner), T)
    End Function

    Function CallHidden(ByVal Owner As Object, ByVal Name As String, ByVal ParamArray Args() As Object) As Object
        Return Owner.GetType.GetMethod(Name, Hidden).Invoke(Owner, Args)
    End Function

    ''' <summary>Opens a menu, as a click on it does.</summary>
    Sub Popup(ByVal Item As MenuItem)
        CallHidden(Item, "OnPopup", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The main window, shown, with no registry settings: a test that starts it inherits
    ''' KeepsUserSettings, which gives the user's back.
    ''' </summary>
    Function StartMainWindow() As EA.Form1
        Registry.CurrentUser.DeleteSubKeyTree("Software\ValdaLor", False)
        Dim a_Main As New EA.Form1
        a_Main.Show()
        Return a_Main
    End Function

    ''' <summary>Types each text into its box, as the user would, and leaves the box.</summary>
    Sub Type(ByVal ParamArray BoxesAndTexts() As Object)
        For i As Integer = 0 To BoxesAndTexts.Length - 1 Step 2
            CType(BoxesAndTexts(i), TextBox).Text = CStr(BoxesAndTexts(i + 1))
        Next
    End Sub

    ''' <summary>The grid's rows as it shows them.</summary>
    Function Rows(ByVal Form As EA.FormSchedule) As List(Of String)
        Return Form.grdSchedule.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))).ToList
    End Function

End Module

''' <summary>
''' A test class that inherits this leaves the user's settings under Software\ValdaLor as each of
''' its tests found them.
''' </summary>
Public MustInherit Class KeepsUserSettings
    Implements IDisposable

    Private Const Settings As String = "Software\ValdaLor"
    Private ReadOnly m_Keys As New List(Of String)
    Private ReadOnly m_Values As New List(Of Tuple(Of String, String, Object, RegistryValueKind))

    Protected Sub New()
        Keep(Settings)
    End Sub

    Private Sub Keep(ByVal Path As String)
        Using a_Key As RegistryKey = Registry.CurrentUser.OpenSubKey(Path)
            If a_Key Is Nothing Then Exit Sub
            m_Keys.Add(Path)
            For Each a_Name As String In a_Key.GetValueNames
                m_Values.Add(Tuple.Create(Path, a_Name, a_Key.GetValue(a_Name), a_Key.GetValueKind(a_Name)))
            Next
            For Each a_Name As String In a_Key.GetSubKeyNames
                Keep(Path & "\" & a_Name)
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree(Settings, False)
        For Each a_Path As String In m_Keys
            Registry.CurrentUser.CreateSubKey(a_Path).Dispose()
        Next
        For Each a_Value In m_Values
            Using a_Key As RegistryKey = Registry.CurrentUser.CreateSubKey(a_Value.Item1)
                a_Key.SetValue(a_Value.Item2, a_Value.Item3, a_Value.Item4)
            End Using
        Next
    End Sub

End Class

Friend Module Loans

    ''' <summary>10,000 at 12% for one year, paid monthly, typed into a calculator's boxes.</summary>
    Sub EnterLoan(ByVal Form As EA.FormSchedule)
        Type(Form.txtPrincipal, "10000", Form.txtRate, "12", Form.txtTerm, "1")
        If Form.txtPaymentsPerYear IsNot Nothing Then Type(Form.txtPaymentsPerYear, "12")
        Form.dtpFirstPayment.Value = New Date(2027, 1, 15)
    End Sub

    ''' <summary>The calculator with the loan entered and its Calculate button clicked.</summary>
    Function Calculated(Of T As EA.FormSchedule)(ByVal Form As T) As T
        EnterLoan(Form)
        Click(Form.btnCalculate)
        Return Form
    End Function

    ''' <summary>Everything a dialog shows: its boxes, lists, labels and grid rows.</summary>
    Function Shown(ByVal Form As Form) As String
        Dim a_Parts As List(Of String) = Form.Controls.Cast(Of Control).Where(Function(c) TypeOf c Is TextBox Or TypeOf c Is ComboBox Or TypeOf c Is DateTimePicker Or TypeOf c Is Label).Select(Function(c) c.Text).ToList
        If TypeOf Form Is EA.FormSchedule Then a_Parts.AddRange(Rows(CType(Form, EA.FormSchedule)))
        Return String.Join(vbLf, a_Parts)
    End Function

End Module

Friend Module Clicks

    ''' <summary>Clicks a button, shown or not.</summary>
    Sub Click(ByVal Button As Button)
        CallHidden(Button, "OnClick", EventArgs.Empty)
    End Sub

End Module
