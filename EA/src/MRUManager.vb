Imports ElbeZa.EA.Common
Imports VelleDex

''' <summary>
''' Keeps the most recently used files, newest first and each once, as the values File1, File2 ...
''' of the registry key it is given, and lists them as items under a menu. A click on an item
''' opens that file through the client.
''' </summary>
Public Class MRUManager

    Private Const MaxFiles As Integer = 4

    Private m_Client As IMRUClient
    Private m_Menu As MenuItem
    Private m_RegistryPath As String
    Private m_Files As New List(Of String)

    Public Sub Initialize(ByVal Client As IMRUClient, ByVal Menu As MenuItem, ByVal RegistryPath As String)
        m_Client = Client
        m_Menu = Menu
        m_RegistryPath = RegistryPath
        m_Files.Clear()
        Using a_Key As Microsoft.Win32.RegistryKey = GetRegKey(m_RegistryPath, False)
            If Not a_Key Is Nothing Then
                For i As Integer = 1 To MaxFiles
                    Dim a_File As Object = a_Key.GetValue("File" & i)
                    If Not a_File Is Nothing Then m_Files.Add(a_File.ToString)
                Next
            End If
        End Using
        ShowFiles()
    End Sub

    ''' <summary>Puts the file at the top of the list.</summary>
    Public Sub Add(ByVal FileName As String)
        m_Files.RemoveAll(Function(f) String.Equals(f, FileName, StringComparison.OrdinalIgnoreCase))
        m_Files.Insert(0, FileName)
        If m_Files.Count > MaxFiles Then m_Files.RemoveRange(MaxFiles, m_Files.Count - MaxFiles)
        Using a_Key As Microsoft.Win32.RegistryKey = GetRegKey(m_RegistryPath, True)
            For i As Integer = 0 To m_Files.Count - 1
                a_Key.SetValue("File" & (i + 1), m_Files(i))
            Next
        End Using
        ShowFiles()
    End Sub

    Private Sub ShowFiles()
        m_Menu.MenuItems.Clear()
        For i As Integer = 0 To m_Files.Count - 1
            Dim a_Item As New MenuItem("&" & (i + 1) & " " & m_Files(i), AddressOf OnFileClick)
            a_Item.Tag = m_Files(i)
            m_Menu.MenuItems.Add(a_Item)
        Next
        m_Menu.Enabled = m_Files.Count > 0
    End Sub

    Private Sub OnFileClick(ByVal sender As Object, ByVal e As EventArgs)
        m_Client.OpenMRUFile(CStr(CType(sender, MenuItem).Tag))
    End Sub

End Class
