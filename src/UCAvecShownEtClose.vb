''' <summary>
''' Base of the panels of MyDisplayUPnP: the form calls Shown once it is shown and Closing when it
''' closes; a panel overrides what it needs.
''' </summary>
Public Class UCAvecShownEtClose
    Inherits UserControl

    Public Overridable Sub Shown()
    End Sub

    Public Overridable Sub Closing()
    End Sub

End Class
