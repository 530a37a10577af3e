' Shows a picture file named on the command line in a topmost, taskbar-free window sized to that
' picture, and lets the user drag it with the left mouse button. Load reads the bitmap, passes it
' to SetBitmap and restores the saved position. MouseDown, MouseMove and MouseUp share the drag
' flag and press point. The position is written to the registry during each drag move and again on
' closing and closed, so the next start reopens where the window was left.
Imports System.Drawing

Namespace WindowsApplication1
''' <summary>
''' Topmost picture window whose screen position is kept under HKCU\Software\belrevik happy new year as
''' the values X and Y.
''' </summary>
Public Class Form2
    Dim bmp2 As Bitmap                                 ' 創建位圖
    ''' <summary>
    ''' Set by a left press and cleared by a left release; while it is true, each mouse move shifts
    ''' the window.
    ''' </summary>
    Dim IsFormBeingDragged As Boolean = False          ' 標識是否移動窗口
    ''' <summary>
    ''' Client coordinates of the left press, which the drag keeps under the cursor.
    ''' </summary>
    Dim MouseDownX As Integer                          ' 標識鼠標左鍵按下的位置
    Dim MouseDownY As Integer
    ''' <summary>
    ''' FormClosing writes the same two values just before this, so the position is saved however
    ''' the window closes.
    ''' </summary>
    Private Sub Form2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Me.Location.X)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Me.Location.Y)
    End Sub

    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Me.Location.X)
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Me.Location.Y)

    End Sub

    Private Sub Form2_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus

    End Sub

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = My.Resources.tree
        Me.Text = "belrevik happy new year"
        Me.ShowInTaskbar = False
        Try
            ' Command() returns the whole command-line text, which is used as one file path.
            If Command() = Nothing Then _
                Application.Exit()
            Try
                ' When the file does not exist, bmp2 stays Nothing, so reading bmp2.Width below
                ' throws and the outer Catch exits the application.
                If IO.File.Exists(Command()) Then _
                    bmp2 = New Bitmap(Command())
            Catch ex As Exception
                MsgBox(ex.Message())
            End Try
            SetBitmap(bmp2)
            Me.TopMost = True
            Me.Width = bmp2.Width
            Me.Height = bmp2.Height
        Catch ex As Exception
            Application.Exit()
        End Try
        ' The position is restored only when both X and Y exist; otherwise the default placement
        ' stays.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Nothing) IsNot Nothing AndAlso My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Nothing) IsNot Nothing Then
            Me.Location = New Point(CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Nothing)), CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Nothing)))
        End If
    End Sub

    Private Sub Form2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Cursor = Cursors.SizeAll
            IsFormBeingDragged = True
            MouseDownX = e.X
            MouseDownY = e.Y
        End If
    End Sub

    Private Sub Form2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If IsFormBeingDragged = True Then
            Dim Coordinates As New Point
            ' Example: pressed at client (10,5), now at (15,5), so the window moves 5 pixels right
            ' and the press point is back under the cursor.
            Coordinates.X = Me.Location.X + (e.X - MouseDownX)
            Coordinates.Y = Me.Location.Y + (e.Y - MouseDownY)
            Me.Location = Coordinates
            Coordinates = Nothing
            ' Saving during the drag keeps the position even if the window never closes normally.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Me.Location.X)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Me.Location.Y)
        End If
    End Sub

    Private Sub Form2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Cursor = Cursors.Default
            IsFormBeingDragged = False
        End If
    End Sub


End Class
End Namespace
