''' <summary>
''' Top-most wait dialog with no control box, so the calling code must close it.
''' </summary>
Public Class FormWait

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
