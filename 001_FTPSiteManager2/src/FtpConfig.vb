''' <summary>
''' Holds the FTP client preferences and moves them between these fields and the registry. Load
''' reads every value with a default, and Save writes them back under the same keys. Text-mode
''' extensions are stored as one semicolon-separated string and kept in memory as a 1-based
''' Collection. The firewall password is kept in the registry only in the form produced by g_crypto.
''' Load must run before Save on a new instance, because Save walks colTextExt, which is Nothing
''' until Load creates it.
''' </summary>
Public Class FtpConfig
    Public defTransferMode As Xceed.Ftp.RepresentationType
    ''' <summary>
    ''' Extension entries, 1-based, rebuilt from the stored list by each Load.
    ''' </summary>
    Public colTextExt As Collection
    Public useFirewall As Boolean
    Public firewallAddress As String
    Public firewallPort As Short
    Public firewallUsername As String
    Public firewallPassword As String
    Public confirmDisconnect As Short
    Public warningFileSize As Long
    Public nbTransferString As String
    Public openOnLocalDblClick As Long

    Public Sub Load()
        defTransferMode = GetSetting("DALSATIX FTP Site Manager 2", "Config", "defTransferMode", 1)

        ' A new Collection on each call keeps repeated Load calls from piling up entries. For
        ' example, "html;htm" splits into {"html","htm"} and adds two items, while an empty stored
        ' string adds one empty item.
        colTextExt = New Collection
        Dim extensions() As String
        Dim extensionList As String
        Dim i As Integer
        extensionList = GetSetting("DALSATIX FTP Site Manager 2", "Config", "textModeExtensions", "html;htm;txt;css;js;asp;vbs;php;bat;cgi;conf;ini;htaccess;c;cpp;h;hpp;java;lua;md5;mak;nfo;patch;pl;py;sql;svg;xml")

        extensions = extensionList.Split(";")
        For i = 0 To UBound(extensions)
            colTextExt.Add(extensions(i))
        Next i

        useFirewall = Convert.ToBoolean(GetSetting("DALSATIX FTP Site Manager 2", "Firewall", "useFirewall", Boolean.FalseString))
        firewallAddress = GetSetting("DALSATIX FTP Site Manager 2", "Firewall", "firewallAddress", "")
        firewallPort = CInt(GetSetting("DALSATIX FTP Site Manager 2", "Firewall", "firewallPort", 1))
        firewallUsername = GetSetting("DALSATIX FTP Site Manager 2", "Firewall", "firewallUsername", "")

        firewallPassword = GetSetting("DALSATIX FTP Site Manager 2", "Firewall", "firewallPassword", "")
        ' An empty value is kept as it is and never passed to Decrypt. Any other value is
        ' decrypted with the same fixed key string that Save uses.
        If firewallPassword <> "" Then
            firewallPassword = g_crypto.Decrypt(firewallPassword, "DalsaTix.GalleTo.FtpConfig")
        End If


        confirmDisconnect = CInt(GetSetting("DALSATIX FTP Site Manager 2", "Config", "ConfirmDisconnect", 0))
        warningFileSize = CInt(GetSetting("DALSATIX FTP Site Manager 2", "Config", "WarningFileSize", 100000))
        openOnLocalDblClick = CInt(GetSetting("DALSATIX FTP Site Manager 2", "Config", "OpenOnLocalDblClick", 0))

        nbTransferString = CInt(GetSetting("DALSATIX FTP Site Manager 2", "Config", "nbTransferString", 10))
    End Sub

    Public Sub Save()
        SaveSetting("DALSATIX FTP Site Manager 2", "Config", "defTransferMode", defTransferMode)
        Dim i As Integer
        Dim extensionList As String

        extensionList = ""

        ' Rejoins the items with ";" only between entries, so {"html","htm"} is saved as
        ' "html;htm" and Load's Split reads it back unchanged.
        For i = 1 To colTextExt.Count
            If extensionList <> "" Then
                extensionList = extensionList & ";"
            End If
            extensionList = extensionList + colTextExt.Item(i)
        Next

        SaveSetting("DALSATIX FTP Site Manager 2", "Config", "textModeExtensions", extensionList)

        SaveSetting("DALSATIX FTP Site Manager 2", "Firewall", "useFirewall", useFirewall.ToString())
        SaveSetting("DALSATIX FTP Site Manager 2", "Firewall", "firewallAddress", firewallAddress)
        SaveSetting("DALSATIX FTP Site Manager 2", "Firewall", "firewallPort", firewallPort)
        SaveSetting("DALSATIX FTP Site Manager 2", "Firewall", "firewallUsername", firewallUsername)

        Dim storedPassword As String
        ' Mirrors Load: an empty password is saved empty, and any other password is encrypted with
        ' the same key string.
        If firewallPassword <> "" Then
            storedPassword = g_crypto.Encrypt(firewallPassword, "DalsaTix.GalleTo.FtpConfig")
        Else
            storedPassword = ""
        End If
        
        SaveSetting("DALSATIX FTP Site Manager 2", "Firewall", "firewallPassword", storedPassword)

        SaveSetting("DALSATIX FTP Site Manager 2", "Config", "ConfirmDisconnect", confirmDisconnect)
        SaveSetting("DALSATIX FTP Site Manager 2", "Config", "WarningFileSize", warningFileSize)
        SaveSetting("DALSATIX FTP Site Manager 2", "Config", "OpenOnLocalDblClick", openOnLocalDblClick)

        SaveSetting("DALSATIX FTP Site Manager 2", "Config", "nbTransferString", nbTransferString)
    End Sub
End Class
