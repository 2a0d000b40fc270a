' Holds one FTP site's connection settings as public fields with no behavior; creationDate takes
' the current time when each object is constructed.
Imports Microsoft.VisualBasic

Public Class FtpConnection
    Public entryName As String
    Public hostName As String
    Public port As Integer
    Public username As String
    Public password As String
    Public remoteDir As String
    Public localDir As String

    Public useFirewall As Short = 0
    Public passiveMode As Short

    Public startPage As String
    Public creationDate As Date = DateTime.Now()
    Public defaultFolder As String = ""

    Public domain As String = ""
    '0 WebSolution, 1 Hosting, 2 Trial, 3 Custom
    Public type As Integer
    Public isLinkedToWcProject As Boolean

    Public Enum ConnectionType As Integer
        WEBSOLUTION = 0
        LMSOFTHOSTING = 1
        TRIAL = 2
        CUSTOM = 3
        ''' <summary>
        ''' FTP shares value 3 with CUSTOM, so the two compare equal and cannot be told apart once
        ''' stored.
        ''' </summary>
        FTP = 3
    End Enum

    Public maxConnections As Integer = 10

End Class
