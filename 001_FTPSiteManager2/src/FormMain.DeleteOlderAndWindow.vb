' Lets the user delete selected remote items older than a chosen date and time, handles the main
' window's minimize and close events, and shows the licence and about dialogs. advancedDelete
' checks the remote selection, collects a cutoff from FormOlderThan, asks for confirmation and
' passes the cutoff to DeleteRemoteFiles as one text value. Closing first stops and disconnects
' any running FTP work, then stores window bounds, window state, list view modes and column widths
' with SaveSetting. While a transfer runs, the progress window's visibility follows whether the
' main form is minimized.
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Public Class FormMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes one trailing backslash, then returns the text after the last backslash; for example
    ''' "C:\data\logs\" becomes "C:\data\logs" and then "logs". If there is no backslash,
    ''' LastIndexOf gives -1, so the whole string is returned.
    ''' </summary>
    Public Function ExtractFoldername(ByVal filepath As String) As String
        If filepath.Trim().EndsWith("\") Then
            filepath = filepath.Remove(filepath.Length - 1, 1)
        End If
        Dim index As Integer = filepath.LastIndexOf("\"c)
        Return filepath.Substring(index + 1)
    End Function

    ''' <summary>
    ''' Stops early with a warning when no remote item is selected. The confirmation text names the
    ''' file only when exactly one file is selected.
    ''' </summary>
    Private Sub advancedDelete()
        Dim answer As Integer
        If RemoteSelection() = LMFTP_SELECTION_TYPE.NONE Then
            MsgBox(ResMan.GetString("OneOrMoreItemRequired"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Dim olderThanForm As New FormOlderThan(Me)
        olderThanForm.ShowDialog()
        If olderThanForm.blnOkPressed = True Then
            Dim confirmDeletion As String
            If RemoteSelection() = LMFTP_SELECTION_TYPE.SINGLE_FILE Then
                confirmDeletion = ResMan.GetString("ConfirmDeleteSingleFile") & " " & _
                    listServer.SelectedItems(0).Text & " ?"
            Else
                confirmDeletion = ResMan.GetString("ConfirmDeleteMultipleFiles")
            End If
            answer = MsgBox(confirmDeletion, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "")
            ' Disposes the dialog here because Exit Sub skips the Dispose call at the end.
            If answer <> MsgBoxResult.Yes Then olderThanForm.Dispose() : Exit Sub
            ' Joins the date part of dtDate and the time part of dtTime into one "yyyy-MM-dd
            ' HH:mm:ss" cutoff string.
            DeleteRemoteFiles(Format$(olderThanForm.dtDate.Value, "yyyy-MM-dd") & " " & Format$(olderThanForm.dtTime.Value, "HH:mm:ss"))
        End If

        olderThanForm.Dispose()
    End Sub
    Private Sub AdvandcedDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AdvandcedDelete.Click
        advancedDelete()
    End Sub

    Private Sub FormMain_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged

        ' Hides the progress form while the main form is minimized during a transfer and shows it
        ' again otherwise. Without a transfer, nothing changes.
        If Me.WindowState = FormWindowState.Minimized And TransferInProgress Then
            m_frmProgress.Visible = False
        ElseIf TransferInProgress Then
            m_frmProgress.Visible = True
        End If
    End Sub

    Private Sub FormMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If FtpOperationInProgress Then
            Try
                If multiXceed.IsBusy Then
                    ' The abort flag is set before Abort so that batch code can tell a user abort
                    ' apart from a failure. The empty Catch blocks let the form keep closing if
                    ' the component throws.
                    m_abortBatch = True
                    multiXceed.Abort()
                End If
            Catch
            End Try
            Try
                If multiXceed.IsConnected Then
                    multiXceed.Disconnect()
                End If
            Catch

            End Try
        End If

        ' Bounds are saved only when the form is not maximized, so the maximized size does not
        ' replace the normal bounds. The window state itself is always saved.
        If Not Me.WindowState = FormWindowState.Maximized Then
            SaveSetting("DALSATIX FTP Site Manager", "Disposition", "FormMain_Left", Me.Left)
            SaveSetting("DALSATIX FTP Site Manager", "Disposition", "FormMain_Top", Me.Top)
            SaveSetting("DALSATIX FTP Site Manager", "Disposition", "FormMain_Width", Me.Width)
            SaveSetting("DALSATIX FTP Site Manager", "Disposition", "FormMain_Height", Me.Height)
        End If
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "FormMain_WindowState", CInt(Me.WindowState))

        ' The view mode of each list is stored as its integer enum value, next to each column
        ' width.
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "LocalView", CInt(listLocal.View))
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "ColumnLocalFile", ColumnLocalFile.Width)
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "ColumnLocalSize", ColumnLocalSize.Width)
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "ColumnLocalType", ColumnLocalType.Width)
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "ColumnLocalDate", ColumnLocalDate.Width)

        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "RemoteView", CInt(listServer.View))
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "ColumnRemoteFile", ColumnServerFile.Width)
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "ColumnRemoteSize", ColumnServerSize.Width)
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "ColumnRemoteType", ColumnServerType.Width)
        SaveSetting("DALSATIX FTP Site Manager", "Disposition", "ColumnRemoteDate", ColumnServerDate.Width)
    End Sub
    ''' <summary>
    ''' Records the last ID first. The about dialog appears only when IsValid(1) returns 0. The
    ''' function returns True only if IsValid(0) is still 0 after the dialog and no days are left;
    ''' in every other case it returns False.
    ''' </summary>
    Private Function IsLimited() As Boolean
        Dim currentVersion As String
        Dim servicePack As String

        m_licence.SaveLastID()

        If m_licence.IsValid(1) = 0 Then
            Dim aboutForm As New FormAbout(Me)
            aboutForm.m_licence = m_licence
            currentVersion = Application.ProductVersion
            servicePack = "0"
            aboutForm.m_Version = currentVersion
            aboutForm.m_ServicePack = servicePack
            aboutForm.ShowDialog(Me)
            If m_licence.IsValid(0) = 0 And (m_licence.GetDaysLeft()) <= 0 Then
                IsLimited = True
                Exit Function
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Reads RES_REGKEY in the en-US culture. It returns True as soon as any character from
    ''' position 11 to 250 differs from "2"; Mid$ is 1-based and gives an empty string past the end,
    ''' so a shorter key also returns True. The warning appears only when every checked character is
    ''' "2".
    ''' </summary>
    Private Function IsAppBatch() As Boolean
        Dim iCounter As Integer
        Dim culture As System.Globalization.CultureInfo
        culture = New System.Globalization.CultureInfo("en-US")


        Dim Reskey As String
        Reskey = ResMan.GetString("RES_REGKEY", culture)

        For iCounter = 10 To 249
            If Mid$(Reskey, iCounter + 1, 1) <> "2" Then Return True
        Next

        MsgBox(ResMan.GetString("RES_NOBATCHINFO"), MsgBoxStyle.OkOnly, ResMan.GetString("RES_WARNING"))
        Return False

    End Function

    Private Sub FormMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The static flag keeps its value between activations, so focus and theme loading happen
        ' only on the first activation.
        Static firstTime As Boolean = True

        If firstTime Then
            GiveLocalFocus()
            firstTime = False
            Elegant.Ui.SkinManager.LoadEmbeddedTheme(CType(8, Elegant.Ui.EmbeddedTheme), CType(17, Elegant.Ui.Product))
            Elegant.Ui.SkinManager.LoadEmbeddedTheme(CType(8, Elegant.Ui.EmbeddedTheme), CType(4097, Elegant.Ui.Product))
            Elegant.Ui.SkinManager.LoadEmbeddedTheme(CType(8, Elegant.Ui.EmbeddedTheme), CType(1, Elegant.Ui.Product))
        End If
    End Sub

    Private Sub Help_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butHelp.Click
        m_util.ShellExecuteA("", ResMan.GetString("HelpLink"))
    End Sub

    Private Sub butAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butAbout.Click
        ' Prepares the about dialog the same way as IsLimited does, and disposes it after the
        ' modal call returns.
        Dim aboutForm As New FormAbout(Me)
        aboutForm.m_licence = m_licence
        aboutForm.m_Version = Application.ProductVersion
        aboutForm.m_ServicePack = "0"
        aboutForm.ShowDialog(Me)
        aboutForm.Dispose()
    End Sub

End Class
