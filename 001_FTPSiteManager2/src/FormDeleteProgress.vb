''' <summary>
''' Derives from the Windows Forms Form and declares no members here.
''' </summary>
Public Class FormDeleteProgress
    Inherits System.Windows.Forms.Form

End Class
