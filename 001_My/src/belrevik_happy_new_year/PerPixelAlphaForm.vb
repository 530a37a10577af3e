Namespace belrevik_happy_new_year
''' <summary>
''' Borderless window whose whole surface is one bitmap, shown at a given opacity. Drawn with
''' managed WinForms only: the bitmap's current frame is copied into the background.
''' </summary>
Public Class PerPixelAlphaForm
    Inherits Form

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.None
        ' Set before the window exists: under Mono, changing it once shown leaves a second window.
        Me.ShowInTaskbar = False
    End Sub

    Public Sub SetBitmap(ByVal bitmap As Bitmap)
        SetBitmap(bitmap, 255)
    End Sub

    ''' <summary>
    ''' Shows the bitmap's active frame as the window's surface and opacity/255 as its opacity.
    ''' </summary>
    Public Sub SetBitmap(ByVal bitmap As Bitmap, ByVal opacity As Byte)
        Dim frame As New Bitmap(bitmap)
        Dim old As Image = Me.BackgroundImage
        Me.BackgroundImage = frame
        Me.Size = frame.Size
        Me.Opacity = opacity / 255
        If old IsNot Nothing Then old.Dispose()
    End Sub
End Class
End Namespace
