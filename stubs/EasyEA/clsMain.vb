' Stand-in for the vendor's licence and update service (EasyEA), which cannot be had here. It
' always refuses: no copy is valid, there is never a renewal code and never an update.
Public Class clsMain

    Public Enum EAModules
        EasyAmortization
    End Enum

    ''' <summary>Raised when an update is found; this stand-in never finds one.</summary>
    Public Event OnUpdatePathFound(ByVal Message As String, ByVal Path As String)

    ''' <summary>
    ''' Always False. Message1 is for the status bar; Message2, shown in a box when not empty, stays
    ''' empty.
    ''' </summary>
    Public Function IsPracticeValid(ByVal ProductModule As EAModules, ByRef Message1 As String, ByRef Message2 As String, ByRef CodeTypeIsRenewal As Boolean) As Boolean
        Message1 = "Not activated: no licence service is available."
        Message2 = ""
        CodeTypeIsRenewal = False
        Return False
    End Function

    Public Function GetRenewalCode(ByRef IsMatched As Boolean) As String
        IsMatched = False
        Return ""
    End Function

    ''' <summary>Looks for an update; none is ever found, so OnUpdatePathFound is not raised.</summary>
    Public Sub GetProductUpdatePath()
    End Sub

    ''' <summary>The path of a pending update, empty when there is none, as here always.</summary>
    Public Function GetProductHardUpdatePath() As String
        Return ""
    End Function

End Class
