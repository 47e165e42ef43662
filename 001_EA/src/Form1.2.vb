Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    Implements VelleDex.IMRUClient

#Region " Vaiables "
#End Region

End Class
