' Reads the recent-file history of two applications from the current user's registry, where each
' list sits under a HistoriqueFichiers subkey as values named Fichier1 to Fichier20. The count
' functions report how many entries are present, and the getter functions fetch one entry by
' zero-based index, so a caller loops from 0 to count minus 1. A missing key gives a count of 0
' and an empty name.
Imports Microsoft.Win32

Public Class RecentWCProjects

    Public Sub New()

    End Sub

    Public Function GetNbHistoryFiles() As Integer

        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\DALSATIX\Web Creator Pro 6\HistoriqueFichiers", True)

        Dim currentFileName As String

        Dim nbfile As Integer = 0
        If key IsNot Nothing Then

            ' Counting stops at the first missing or empty value and caps at 20. For example, with
            ' Fichier1 and Fichier2 set and Fichier3 empty, the result is 2 even if Fichier4 is
            ' set.
            For i As Integer = 1 To 20

                currentFileName = key.GetValue("Fichier" & i, "")

                If currentFileName = "" Then
                    key.Close()
                    Return nbfile
                Else
                    nbfile = nbfile + 1
                End If
            Next
            key.Close()
        End If

        Return nbfile
    End Function

    Public Function GetHistoryFile(index As Integer) As String

        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\DALSATIX\Web Creator Pro 6\HistoriqueFichiers", True)

        If Not key Is Nothing Then
            ' Index is zero-based while the value names start at 1, so index 0 reads Fichier1. A
            ' missing value returns an empty string.
            Dim fileName = key.GetValue("Fichier" & (index + 1), "")
            key.Close()

            Return fileName
        Else
            Return ""
        End If

    End Function


    Public Function GetNbHistoryFilesMC() As Integer

        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\DALSATIX\Mobile Creator 1\HistoriqueFichiers", True)

        Dim currentFileName As String

        Dim nbfile As Integer = 0
        If key IsNot Nothing Then

            ' Same counting rule as GetNbHistoryFiles, applied to the other application's key.
            For i As Integer = 1 To 20

                currentFileName = key.GetValue("Fichier" & i, "")

                If currentFileName = "" Then
                    key.Close()
                    Return nbfile
                Else
                    nbfile = nbfile + 1
                End If
            Next
            key.Close()
        End If

        Return nbfile
    End Function

    Public Function GetHistoryFileMC(index As Integer) As String

        Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\DALSATIX\Mobile Creator 1\HistoriqueFichiers", True)

        If Not key Is Nothing Then
            Dim fileName = key.GetValue("Fichier" & (index + 1), "")
            key.Close()

            Return fileName
        Else
            Return ""
        End If

    End Function

End Class
