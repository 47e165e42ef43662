' Holds the state of the main window: one instance of each of seven child forms, a DataSet, an
' MRUManager, an XML writer field and two EasyEA.clsMain objects whose events the class can
' handle. Construction runs in a fixed order: the base constructor, then the field initializers
' that create the child forms and helpers, then InitializeComponent, which builds the menus,
' toolbar, status bar, dialogs and timer declared below. Dispose releases the designer's component
' container before handing off to the base form. Implementing IMRUClient obliges the class to
' supply that interface's members.
Imports System.Xml
Imports System.Data
Imports System.Math
Imports System.Drawing.Printing
Imports VelleDex
Imports ElbeZa.EA.Common


Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Implements IMRUClient


    ''' <summary>
    ''' Has no initializer, so it is Nothing until assigned, and any call on it before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Private MyXmlTextWriter As XmlTextWriter

    'real form object
    Private m_formregular As New FormRegular
    ''' <summary>
    ''' Like m_formregular, each of these child forms is created with New as a field initializer, so
    ''' every one exists from Form1's construction onward, whether or not it is ever shown.
    ''' </summary>
    Private m_formballoon As New FormBalloon
    Private m_formBiweek As New FormBiWeekly
    Private m_formFormQuick As New FormQuick
    Private m_formFormVariablePrincipalPayment As New FormVariablePrincipalPayment
    Private m_formFormExtraPrincipalPayment As New FormExtraPrincipalPayment
    Private m_formInterestOnly As New FormInterestOnly
    ''' <summary>
    ''' Has no initializer, so it starts as Nothing rather than an empty string.
    ''' </summary>
    Private m_FileName As String

    ''' <summary>
    ''' The constructor argument sets DataSetName, which WriteXml uses as the root element name and
    ''' ReadXml does not require to match.
    ''' </summary>
    Private m_DataSet As New DataSet("EAW70")

#Region " Most Recently Used Manager"

    ''' <summary>
    ''' A single manager is created per Form1 instance, before InitializeComponent runs.
    ''' </summary>
    Private m_MRUManager As New MRUManager


#End Region
    Private UpdatePath_ As String = ""
    ''' <summary>
    ''' Starts False, and nothing in the constructor sets it.
    ''' </summary>
    Private IsKeyValid_ As Boolean = False

    ''' <summary>
    ''' Because it is declared WithEvents, any Handles clauses for it attach only when an object is
    ''' assigned, so its handlers stay inactive while it is Nothing.
    ''' </summary>
    Private WithEvents EAKey_ As EasyEA.clsMain = Nothing
    Friend WithEvents MenuItem42 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTechSupport As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Unlike EAKey_, this one is created at construction, so Handles clauses bound to it are
    ''' connected from the start.
    ''' </summary>
    Private WithEvents EALicKey_ As New EasyEA.clsMain

#Region "Windows Form Designer generated code "

    'Windows Form Designer generated code
    Public Sub New()
        ' In Visual Basic the field initializers above run right after this base call, so the
        ' child forms, DataSet and managers already exist when InitializeComponent runs.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' True only when Dispose is called explicitly; a finalizer call passes False, and managed
        ' objects such as the container must not be touched then.
        If disposing Then
            ' Stays Nothing if the designer added no components needing a container, so the check
            ' avoids a null call.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs whether disposing is True or False, so the base form always releases its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigned in InitializeComponent; WithEvents lets Handles clauses bind each menu item's Click
    ''' event as soon as it is assigned.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_File As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Edit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_View As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Start As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Options As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Help As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents MenuItem_View_Toolbars As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Start_Regular As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Start_Balloon As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Start_Extra As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Start_Interest As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Start_Variable As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Start_Quick As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem_Start_Bi As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' The dialog objects are created once and reused, so settings such as the last file name
    ''' persist between uses.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem21 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem25 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem26 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem27 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem28 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem29 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem30 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem31 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem32 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem33 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem34 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem35 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem36 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem37 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem38 As System.Windows.Forms.MenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton10 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton15 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton16 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem39 As System.Windows.Forms.MenuItem
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can update controls
    ''' without marshalling.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem40 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem41 As System.Windows.Forms.MenuItem
#End Region

End Class
