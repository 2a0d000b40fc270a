''' <summary>
''' The ribbon commands; the designer's buttons name them through CommandName.
''' </summary>
Public NotInheritable Class ApplicationCommands
    Public Shared ReadOnly Connect As New Elegant.Ui.Command("Connect")
    Public Shared ReadOnly Disconnect As New Elegant.Ui.Command("Disconnect")
    Public Shared ReadOnly Upload As New Elegant.Ui.Command("Upload")
    Public Shared ReadOnly Download As New Elegant.Ui.Command("Download")
End Class
