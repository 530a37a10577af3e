' Shows an image file named on the command line in a small window that can be moved, and keeps its
' settings under one HKEY_CURRENT_USER registry key. Load reads that key. When "animation" is 1,
' the file opens as a multi-frame image and Timer1 steps through its frames. Otherwise the still
' bitmap and an "opacity pick" value go to SetBitmap once. Dragging with the left button moves the
' window, and the position is written to the registry on every move and again on close, so the
' next Load can restore it.
Imports System.Drawing.Imaging
Imports System.IO
Namespace belrevik_happy_new_year
Public Class Form2
    ''' <summary>
    ''' Still image used only when animation is off; stays Nothing if the command-line path is not
    ''' an existing file.
    ''' </summary>
    Dim bmp2 As Bitmap
    Dim IsFormBeingDragged As Boolean = False
    ''' <summary>
    ''' Pointer position inside the form when the left button went down, used as the grab offset
    ''' while dragging.
    ''' </summary>
    Dim MouseDownX As Integer
    Dim MouseDownY As Integer
    Dim myImage As Image
    ''' <summary>
    ''' Number of frames along frameDimension, set once in Load; the timer wraps its frame index at
    ''' this count.
    ''' </summary>
    Dim im_frame As Integer
    Dim frameDimension
    ''' <summary>
    ''' Index of the frame the next tick selects, starting at 0.
    ''' </summary>
    Dim i As Integer

    Private Sub Form2_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop

    End Sub


    Private Sub Form2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' FormClosing has already written the same two values; this repeats the write with the
        ' final location after the form has closed.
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
            Me.AllowDrop = True
            ' This is a late-bound comparison, so TopMost stays off unless the stored value equals
            ' 1.
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost pick", 0) = 1 Then
                Me.TopMost = True
            End If
            If Command() = Nothing Then

            End If
            Try
                If File.Exists(Command()) Then
                    bmp2 = New Bitmap(Command)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)

            End Try
            ' Both X and Y must exist before the saved position is applied; otherwise the form
            ' keeps its default location.
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Nothing) IsNot Nothing Then
                If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Nothing) IsNot Nothing Then
                    Me.Location = New Point(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Nothing), My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Nothing))
                End If
            End If

            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "animation", 0) = 1 Then
                If File.Exists(Command()) Then
                    myImage = Image.FromFile(Command())

                    ' Frames are counted and selected along this first listed dimension, so
                    ' frameDimension must be set before the timer starts.
                    frameDimension = New FrameDimension(myImage.FrameDimensionsList(0))


                    im_frame = myImage.GetFrameCount(frameDimension)
                    Me.Width = myImage.Width
                    Me.Height = myImage.Height
                    myImage.SelectActiveFrame(frameDimension, 0)
                    ' A non-numeric stored interval falls back to 500 ms, while a name absent from
                    ' an existing key yields the GetValue default of 600.
                    If IsNumeric(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Animation Interval", 600)) Then
                        Timer1.Interval = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Animation Interval", 600)
                    Else
                        Timer1.Interval = 500
                    End If
                    Timer1.Enabled = True
                Else
                    Application.Exit()
                End If
            Else
                ' GetValue returns Nothing when the key itself is absent, and If(…, 255) then
                ' supplies full opacity.
                SetBitmap(bmp2, If(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", 255), 255))

                ' Reading Width of a bmp2 that is still Nothing raises an exception, which the
                ' outer Catch answers with Application.Exit.
                Me.Width = bmp2.Width
                Me.Height = bmp2.Height


            End If
        Catch ex As Exception
            Application.Exit()
        End Try


    End Sub
    Private Sub Form2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Cursor = System.Windows.Forms.Cursors.SizeAll
            IsFormBeingDragged = True
            MouseDownX = e.X
            MouseDownY = e.Y
        End If
    End Sub

    Private Sub Form2_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If IsFormBeingDragged Then
            Dim pt As New Point()
            ' e.X and e.Y are relative to the form, so adding their change since MouseDown moves
            ' the form by the pointer's travel. Grabbing at (10,10) and moving to (15,12) shifts
            ' the form 5 right and 2 down, which keeps the grab point under the cursor.
            pt.X = (Me.Location.X + (e.X - MouseDownX))
            pt.Y = (Me.Location.Y + (e.Y - MouseDownY))
            Me.Location = pt
            pt = Nothing
            ' Saving on each move keeps the stored position current even if the close events never
            ' run.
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

    Private Sub Form2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Draws the frame left active by the previous tick before switching frames; on the first
        ' tick that is frame 0, selected in Load.
        SetBitmap(myImage, My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", 255))
        myImage.SelectActiveFrame(frameDimension, i)
        SetBitmap(myImage, My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", 255))
        i = i + 1
        ' With 3 frames, i runs 0, 1, 2. After frame 2 it becomes 3, 2 < 3 holds, and i resets to
        ' 0.
        If im_frame - 1 < i Then
            i = 0
        End If
    End Sub
    Private Sub noth()


    End Sub

End Class
End Namespace
