Imports System.ComponentModel
''' <summary>
''' Button that change when passing the mouse, from an image. No text.
''' </summary>
Public Class LMButtonXP
    Inherits System.Windows.Forms.PictureBox

    Public m_ImageList As System.Windows.Forms.ImageList = Nothing ' image list to take images from
    Private m_ImageIndex As Integer = -1 ' image index to take images from
    Private bmpdisable As Bitmap ' bitmap disable for unauthorise access
    Private inside As Boolean = False
    Private m_islarge As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    Property islarge() As Boolean
        Get
            Return m_islarge
        End Get
        Set(ByVal Value As Boolean)
            m_islarge = Value
            Refresh()
        End Set
    End Property

    ' image index to take images from
    Property ImageIndex() As Integer
        Get
            Return m_ImageIndex
        End Get
        Set(ByVal Value As Integer)
            m_ImageIndex = Value
            bmpdisable = Nothing
            Refresh()
        End Set
    End Property

    ' image list to take images from
    Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return m_ImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            m_ImageList = Value
            bmpdisable = Nothing
            Refresh()
        End Set
    End Property

    ' create the bitmap disable
    Private Sub CreateBitmapDisable(ByRef img As Image)
        Dim grey As Integer

        bmpdisable = New Bitmap(img)

        Dim i As Integer
        Dim j As Integer
        Dim pixel As Color

        For i = 0 To bmpdisable.Width - 1
            For j = 0 To bmpdisable.Height - 1
                pixel = bmpdisable.GetPixel(i, j)

                If pixel.A <> 0 Then
                    ' The weights add up to 129, so every visible pixel becomes a grey between 97
                    ' and 226 (white gives 226). FromArgb without alpha makes those pixels opaque,
                    ' while fully transparent pixels keep their value.
                    grey = pixel.R * 54 / 255 + pixel.G * 66 / 255 + pixel.B * 9 / 255 + 97
                    pixel = Color.FromArgb(grey, grey, grey)
                    bmpdisable.SetPixel(i, j, pixel)
                End If
            Next
        Next
    End Sub

    Private Sub PictureBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim img As Image
        Dim background As Image
        Dim imgLeft As Integer
        Dim imgTop As Integer

        ' islarge chooses the 31 background over the 24 one, and that background is drawn whenever
        ' no image is set or the pointer is over the button.
        If m_islarge Then
            background = PictureBoxBackGround31.Image
        Else
            background = PictureBoxBackGround24.Image
        End If

        ' if there is no image then display the default image
        If m_ImageList Is Nothing Or m_ImageIndex = -1 Then
            e.Graphics.DrawImage(background, 0, 0)
            Return
        End If

        img = m_ImageList.Images.Item(m_ImageIndex)

        ' Centres the image; an image larger than the control gets negative offsets and is
        ' clipped.
        imgLeft = (Me.Width - img.Width) / 2
        imgTop = (Me.Height - img.Height) / 2

        ' draw image
        If Me.Enabled = False Then
            ' The grey bitmap is built from the first image drawn while disabled and reused
            ' afterwards. Setting ImageIndex or ImageList drops it, so it is rebuilt.
            If bmpdisable Is Nothing Then
                CreateBitmapDisable(img)
            End If

            e.Graphics.DrawImage(bmpdisable, imgLeft, imgTop)
        ElseIf inside = True Then
            Dim ia As New Imaging.ImageAttributes
            Dim cm As New Imaging.ColorMatrix

            cm.Matrix00 = 1.0F
            cm.Matrix11 = 1.0F
            cm.Matrix22 = 1.0F
            ' The hover background keeps its colours and is drawn at 90% opacity.
            cm.Matrix33 = 0.9F

            ia.SetColorMatrix(cm)
            Dim w As Integer = background.Width
            Dim h As Integer = background.Height

            ' draw background
            e.Graphics.DrawImage(background, _
                                 New Rectangle(0, 0, w, h), _
                                 0, 0, w, h, _
                                 GraphicsUnit.Pixel, ia)
            ia.Dispose()

            e.Graphics.DrawImage(img, imgLeft, imgTop)
        Else
            e.Graphics.DrawImage(img, imgLeft, imgTop)
        End If
        ' Each read of the image list gives a new copy of the image.
        img.Dispose()
    End Sub

    Private Sub PictureBox_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' The flag makes Paint draw the hover background until MouseLeave clears it.
        inside = True
        Refresh()
    End Sub

    Private Sub PictureBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        inside = False
        Refresh()
    End Sub

End Class
