''' <summary>
''' About box: program name, version, service pack and the licence state read from m_licence,
''' which the caller sets before ShowDialog.
''' </summary>
Public Class FormAbout
    Private m_frmMain As FormMain
    Public m_licence As LMFTPUtilWRP.CLMLicence
    Public m_Version As String
    Public m_ServicePack As String

    Public Sub New(ByVal frmMain As FormMain)
        InitializeComponent()
        m_frmMain = frmMain
    End Sub

    Private Sub FormAbout_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        lblProduct.Text = ResMan.GetString("RES_APPNAME")
        Me.Text = "About " & lblProduct.Text
        lblVersion.Text = "Version " & m_Version
        lblServicePack.Text = "Service pack " & m_ServicePack
        lblLicence.Text = LicenceText()
    End Sub

    Private Function LicenceText() As String
        If m_licence Is Nothing Then Return "Not licensed"
        If m_licence.IsValid(0) <> 0 Then Return "Licensed"
        Dim days As Integer = m_licence.GetDaysLeft()
        If days > 0 Then Return "Trial version: " & days & " day(s) left"
        Return "Not licensed: the trial period has ended"
    End Function
End Class
