Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Implements VelleDex.IMRUClient

#Region " Vaiables "
    ''' <summary>The page Help &gt; Support Center opens.</summary>
    Private Const SupportPage As String = "https://support.example.com/"
#End Region

End Class
