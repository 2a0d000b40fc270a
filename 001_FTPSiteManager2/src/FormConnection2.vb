Imports LMFTPUtilWRP

Friend Class FormConnection2
    Inherits Form
    Dim m_connection As FtpConnection
    ''' <summary>
    ''' Read by the caller after the dialog hides; True only after OK validation passed.
    ''' </summary>
    Public blnOkPressed As Boolean
    ''' <summary>
    ''' True when the user chose Connect; the caller reads it after the dialog hides.
    ''' </summary>
    Public blnConnectPressed As Boolean

    Dim m_frmmain As FormMain
    Dim m_ResMan As Resources.ResourceManager = _
        New Resources.ResourceManager("FTPSiteManager2.strings", _
            Me.GetType().Assembly)

    Dim MeNew As FormMain

    ''' <summary>
    ''' One entry of the profile list: the values copied into the dialog when that profile is
    ''' chosen.
    ''' </summary>
    Private Class ConnectionPreset

        Public m_name As String
        Public m_ftpAddress As String
        Public m_startPage As String
        Public m_remoteDir As String
        Public m_username As String
        Public m_password As String

        Public Sub New(ByVal name As String, ByVal ftpAddress As String, ByVal startPage As String, _
            ByVal remoteDir As String, ByVal username As String, ByVal password As String)
            m_name = name
            m_ftpAddress = ftpAddress
            m_startPage = startPage
            m_remoteDir = remoteDir
            m_username = username
            m_password = password
        End Sub

    End Class

    ''' <summary>
    ''' One-based VB Collection of ConnectionPreset, keyed by preset name; combo order follows
    ''' insertion order.
    ''' </summary>
    Private colPresets As New Collection

    Private Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal frmmain As FormMain)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        m_frmmain = frmmain
    End Sub

    Public Sub InitPresets()
        Dim index As Integer
        Dim connection As FtpConnection

        ' The blank preset is added first so it is the first entry in the profile list.
        colPresets.Add(New ConnectionPreset( _
            "", _
            "", _
            "", _
            "", _
            "", _
            ""), _
            "")

        colPresets.Add(New ConnectionPreset("<IFrance>", _
            "ftp.ifrance.com", _
            "index.htm", _
            "", _
            "", _
            ""), "<IFrance>")

        colPresets.Add(New ConnectionPreset("<IQuebec>", _
            "ftp.iquebec.com", _
            "index.htm", _
            "", _
            "", _
            ""), "<IQuebec>")

        colPresets.Add(New ConnectionPreset("<Yahoo! (Français)>", _
            "ftp.cf.geocities.com", _
            "index.htm", _
            "", _
            "", _
            ""), "<Yahoo! (Français)>")

        ' Name and key are built from the same resource string, so they always match; the remote
        ' folder holds an angle-bracket entry for the user to replace.
        colPresets.Add(New ConnectionPreset("<" & m_ResMan.GetString("RES_VIDEOTRON") & ">", _
            "ftp.pages.infinit.net", _
            "index.html", _
            "/<" & m_ResMan.GetString("RES_USERNAME") & ">", _
            "", _
            ""), "<" & m_ResMan.GetString("RES_VIDEOTRON") & ">")

        colPresets.Add(New ConnectionPreset("<Yahoo! (English)>", _
            "ftp.geocities.com", _
            "index.htm", _
            "", _
            "", _
            ""), "<Yahoo! (English)>")

        colPresets.Add(New ConnectionPreset("<HTML Planet>", _
            "ftp.htmlplanet.com", _
            "index.html", _
            "", _
            "", _
            ""), "<HTML Planet>")

        colPresets.Add(New ConnectionPreset("<Tripod (1)>", _
            "ftp.tripod.com", _
            "index.html", _
            "", _
            "", _
            ""), "<Tripod (1)>")

        colPresets.Add(New ConnectionPreset("<Tripod (2)>", _
            "ftp1.tripod.com", _
            "index.html", _
            "", _
            "", _
            ""), "<Tripod (2)>")

        colPresets.Add(New ConnectionPreset("<Tripod (3)>", _
            "ftp3.tripod.com", _
            "index.html", _
            "", _
            "", _
            ""), "<Tripod (3)>")

        ' g_connections is read from index 1, as a one-based collection.
        For index = 1 To g_connections.Count
            connection = g_connections.Item(index)
            Try
                ' Collection.Add throws on a duplicate key, and keys compare without case; the
                ' empty Catch skips a saved connection whose name repeats an earlier preset or
                ' connection, so it is missing from the list.
                colPresets.Add(New ConnectionPreset( _
                    connection.entryName, _
                    connection.hostName, _
                    connection.startPage, _
                    connection.remoteDir, _
                    connection.username, _
                    connection.password), _
                    connection.entryName)
            Catch
            End Try
        Next index

        cboProfile.Items.Clear()
        For index = 1 To colPresets.Count
            Dim preset As ConnectionPreset
            preset = colPresets.Item(index)
            cboProfile.Items.Add(preset.m_name)
        Next index


    End Sub


    ' ================================================================================
    ' SetConnection
    '
    ' Abstract:
    '   Sets the connection properties for editing
    '

    ' ================================================================================
    ' ================================================================================
    Public Sub SetConnection(ByRef con As FtpConnection)


        ' Must be called before the form loads, because Load and butOK_Click read m_connection
        ' without checking for Nothing.
        m_connection = con

    End Sub


    ' ================================================================================
    ' butOK_Click
    '
    ' Abstract:
    '   Validate the information and close the modal dialog
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click

        Dim ConNameIndex As Integer
        Dim ConNameMatchCount As Integer
        Dim ConNameMatchThreshold As Integer

        ' *** Disallow empty connection names ***

        If txtEntryName.Text = "" Then
            MsgBox(ResMan.GetString("EmptyEntryName"), MsgBoxStyle.Exclamation, "")
            Exit Sub
        End If

        ' *** Disallow names that already exist on the list ***

        ConNameMatchCount = 0
        For ConNameIndex = 1 To g_connections.Count
            ' UCase on both sides makes the uniqueness test case-insensitive, so "home" clashes
            ' with "Home".
            If UCase(g_connections.Item(ConNameIndex).entryName) = UCase(txtEntryName.Text) Then ConNameMatchCount += 1
        Next ConNameIndex

        ' *** Exclude the entry name that is being updated ***

        ConNameMatchThreshold = 0
        ' Editing keeps the entry in g_connections, so one match with its own current name is
        ' allowed. Example: editing "Home" and keeping "Home" gives count 1, threshold 1,
        ' accepted; renaming it to "Work" while another "Work" exists gives count 1, threshold 0,
        ' rejected.
        If UCase(m_connection.entryName) = UCase(txtEntryName.Text) Then ConNameMatchThreshold = 1


        If ConNameMatchCount > ConNameMatchThreshold Then
            MsgBox(ResMan.GetString("ConnectionNameExists"), MsgBoxStyle.Exclamation, "")
            Exit Sub
        End If


        If txtHost.Text = "" Then
            MsgBox(ResMan.GetString("EmptyHostName"), MsgBoxStyle.Exclamation, "")
            Exit Sub
        End If

        If ValidatePort(txtPort.Text) = False Then
            MsgBox(ResMan.GetString("InvalidPort"), MsgBoxStyle.Exclamation, "")
            Exit Sub
        End If

        m_connection.entryName = txtEntryName.Text
        m_connection.hostName = txtHost.Text
        ' CInt comes after ValidatePort has accepted the text; running it on unchecked text could
        ' throw.
        m_connection.port = CInt(txtPort.Text)
        m_connection.username = txtUsername.Text
        m_connection.password = txtPassword.Text
        m_connection.localDir = txtLocalDir.Text
        m_connection.remoteDir = txtRemoteDir.Text
        ' The checkbox means "disable", so its state is stored inverted: checked saves 0,
        ' unchecked saves 1.
        If chkDisableFirewall.Checked Then
            m_connection.useFirewall = 0
        Else
            m_connection.useFirewall = 1
        End If

        If chkPassiveMode.Checked Then
            m_connection.passiveMode = 1
        Else
            m_connection.passiveMode = 0
        End If

        m_connection.startPage = cboStartPage.Text

        blnOkPressed = True
        blnConnectPressed = False
        ' Setting DialogResult ends ShowDialog but keeps the form alive, so the caller can still
        ' read the flags and m_connection.
        DialogResult = DialogResult.OK
    End Sub


    ' ================================================================================
    ' butConnect_Click
    '
    ' Abstract:
    '   Validate the information, close the modal dialog, and initiate a login to
    '   the server
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub butConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butConnect.Click
        ' Connect runs the same validation and save as OK.
        butOK_Click(Nothing, Nothing)

        ' Set after the call because butOK_Click clears this flag.
        blnConnectPressed = True
    End Sub


    ' ================================================================================
    ' butCancel_Click
    '
    ' Abstract:
    '   Close the modal dialog
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        blnOkPressed = False
        blnConnectPressed = False
        DialogResult = DialogResult.Cancel
    End Sub


    ' ================================================================================
    ' FormConnection2_Load
    '
    ' Abstract:
    '   Fill in the presets and copy the connection properties into the dialog.
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub FormConnection2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Presets are filled first, then the fields are copied from m_connection so they show the
        ' saved values.
        InitPresets()
        txtEntryName.Text = m_connection.entryName
        txtHost.Text = m_connection.hostName
        txtPort.Text = m_connection.port
        txtUsername.Text = m_connection.username
        txtPassword.Text = m_connection.password
        txtLocalDir.Text = m_connection.localDir
        txtRemoteDir.Text = m_connection.remoteDir
        ' Only 1 means the firewall is used; any other stored value shows the box checked.
        If m_connection.useFirewall = 1 Then
            chkDisableFirewall.Checked = False
        Else
            chkDisableFirewall.Checked = True
        End If
        ' Only 1 turns passive mode on; any other value loads unchecked.
        If m_connection.passiveMode = 1 Then
            chkPassiveMode.Checked = True
        Else
            chkPassiveMode.Checked = False
        End If
        cboStartPage.Text = m_connection.startPage
    End Sub


    ' ================================================================================
    ' cboProfile_SelectedIndexChanged
    '
    ' Abstract:
    '   This event is triggered when the selection from the combo box changes.
    '   The connection preset is looked up and copied to the connection dialog.
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub cboProfile_SelectedIndexChanged( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) _
        Handles cboProfile.SelectedIndexChanged

        ' Note - cbpProfile.SelectedIndex is a zero based index, the
        ' collection is one based indexed.

        Dim preset As ConnectionPreset

        ' The combo items were added in the same order as colPresets, so SelectedIndex + 1 picks
        ' the matching preset; index 0 maps to the blank first preset, which clears host, remote
        ' folder and start page.
        preset = colPresets.Item(cboProfile.SelectedIndex + 1)

        ' *** Set Start Page ***
        cboStartPage.Text = preset.m_startPage

        ' *** Set Host ***
        txtHost.Text = preset.m_ftpAddress

        ' *** Set Remote Dir ***
        txtRemoteDir.Text = preset.m_remoteDir

        ' *** Set username (unless it is a blank) ***
        If Not preset.m_username = "" Then
            ' Built-in presets have no credentials, so choosing one keeps whatever username was
            ' typed.
            txtUsername.Text = preset.m_username
        End If

        ' *** Set password (unless it is a blank) ***
        If Not preset.m_password = "" Then
            ' Same rule as the username: an empty preset password leaves the typed one in place.
            txtPassword.Text = preset.m_password
        End If

    End Sub


    ' ================================================================================
    ' ButBrowse_Click
    '
    ' Abstract:
    '   This event is triggered when the button is clicked.  The directory browser
    '   dialog is launched, and the output is set in the dialog.
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub ButBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButBrowse.Click
        Dim szWorkDirectory As String
        Dim objSystem As LMFTPUtilWRP.CLMSystem

        szWorkDirectory = ""

        objSystem = New CLMSystem
        ' Browse fills szWorkDirectory; an empty result leaves the current local folder unchanged.
        objSystem.Browse(Me.Handle, szWorkDirectory)


        If szWorkDirectory <> "" Then
            txtLocalDir.Text = szWorkDirectory
        End If



    End Sub

    ' ================================================================================
    ' HelpDlg
    '
    ' Abstract:
    '   This function is the workhorse of online help.  It opens an HTML window
    '   on the help topic that is passed in.  (Note - help topic 2
    '   represents the Connection Dialog).
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub HelpDlg()

        ' *** Open Connection Page ***
        m_frmmain.OpenHelp(2)

    End Sub


    ' ================================================================================
    ' ButHelp_Click
    '
    ' Abstract:
    '   This event is triggered when the help button is clicked.  All we need to do
    '   is call a common help routine that displays the help dialog.
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub ButHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButHelp.Click
        HelpDlg()
    End Sub

    ' ================================================================================
    ' FormConnection2_HelpRequested
    '
    ' Abstract:
    '   This event is triggered when the user presses the F1 key to request help
    '   for the dialog.  We catch this event, and call the common help routine
    '   that displays the help dialog.
    '

    ' ================================================================================
    ' ================================================================================
    Private Sub FormConnection2_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ' *** Open Connection Page ***
        HelpDlg()
    End Sub


    ' ================================================================================
    ' ProcessDialogKey
    '
    ' Abstract:
    '   Process keyboard events.  ESC = Cancel, and Enter = OK
    '

    ' ================================================================================
    ' ================================================================================
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Escape and Enter are handled here before the base class sees them; returning True marks
        ' the key as used, so Enter saves from any control, including the start page combo.
        If keyData = Keys.Escape Then
            butCancel_Click(Nothing, Nothing)
            Return True
        End If

        If keyData = Keys.Enter Then
            butOK_Click(Nothing, Nothing)
            Return True
        End If

        Return MyBase.ProcessDialogKey(keyData)

    End Function

End Class
