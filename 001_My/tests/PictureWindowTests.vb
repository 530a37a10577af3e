Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Linq
Imports System.Threading
Imports Xunit

''' <summary>
''' Runs the built picture window under Mono as a user runs it, each start with its own HOME (and so
''' its own Mono registry), and finds, measures and drags its window with xdotool.
''' </summary>
Public Class PictureWindowTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh temporary directory to
    ''' use as HOME, and settings written in one test never reach another.
    ''' </summary>
    Private ReadOnly home As String = Path.Combine(Path.GetTempPath(), "pw-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Every process started here is recorded so that Dispose can stop any window a test left
    ''' running.
    ''' </summary>
    Private ReadOnly started As New List(Of Process)

    Private ReadOnly Property SettingsFile As String
        Get
            ' This is where the program's current-user values land when HOME is this directory.
            ' Seed writes this file and the drag test polls it.
            Return Path.Combine(home, ".mono", "registry", "CurrentUser", "software", "belrevik happy new year", "values.xml")
        End Get
    End Property

    Public Sub New()
        Directory.CreateDirectory(home)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In started
            ' Each process is waited on after the kill so that none still has files open when the
            ' directory below is deleted.
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(home, True)
    End Sub

    Private Sub Seed(ParamArray values() As String)
        Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile))
        Dim xml = "<values>"
        ' Arguments come as name/value pairs. For example, Seed("X", "0", "Y", "50") writes two
        ' value elements. An odd count would index past the end.
        For i = 0 To values.Length - 1 Step 2
            ' Every seeded value is written as an int.
            xml &= String.Format("<value name=""{0}"" type=""int"">{1}</value>", values(i), values(i + 1))
        Next
        File.WriteAllText(SettingsFile, xml & "</values>")
    End Sub

    Private Function Start(picture As String) As Process
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "belrevik happy new year.exe")
        ' The exe path is quoted because its file name contains spaces.
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & picture) With {.UseShellExecute = False}
        ' Only the child's HOME changes, so the child reads and writes its registry under this
        ' test's directory.
        info.EnvironmentVariables("HOME") = home
        Dim p = Process.Start(info)
        started.Add(p)
        Return p
    End Function

    Private Shared Function Xdotool(args As String) As String
        Dim info As New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(info)
            Dim output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>The window's id, once it shows.</summary>
    Private Shared Function FindWindow() As String
        ' The search is tried up to 100 times with 100 ms pauses, about ten seconds in all, before
        ' giving up.
        For i = 1 To 100
            ' The anchored pattern matches only a title that is exactly the program's name, and
            ' only on visible windows.
            Dim id = Xdotool("search --onlyvisible --name ""^belrevik happy new year$""")
            ' xdotool prints one id per line, and the first one is used.
            If id <> "" Then Return id.Split(ControlChars.Lf)(0)
            Thread.Sleep(100)
        Next
        Throw New TimeoutException("the picture window did not show")
    End Function

    Private Shared Function Geometry(id As String) As Rectangle
        Dim values As New Dictionary(Of String, Integer)
        ' With --shell, each output line has the form NAME=number, so every line must split into a
        ' key and an integer. X, Y, WIDTH and HEIGHT are then taken from the dictionary.
        For Each line In Xdotool("getwindowgeometry --shell " & id).Split(ControlChars.Lf)
            Dim parts = line.Split("="c)
            values(parts(0)) = CInt(parts(1))
        Next
        Return New Rectangle(values("X"), values("Y"), values("WIDTH"), values("HEIGHT"))
    End Function

    Private Shared Function PixelAt(x As Integer, y As Integer) As Color
        ' A one-by-one bitmap receives a copy of the single screen pixel at (x, y).
        Using shot As New Bitmap(1, 1)
            Using g = Graphics.FromImage(shot)
                g.CopyFromScreen(x, y, 0, 0, New Size(1, 1))
            End Using
            Return shot.GetPixel(0, 0)
        End Using
    End Function

    Private Function MakePicture(name As String, width As Integer, height As Integer, colour As Color) As String
        Dim file = Path.Combine(home, name)
        Using bmp As New Bitmap(width, height)
            Using g = Graphics.FromImage(bmp)
                g.Clear(colour)
            End Using
            bmp.Save(file, ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>A GIF of one frame each colour, written by hand (the codes stay 3 bits wide: a clear code before every two pixels).</summary>
    Private Function MakeGif(name As String, width As Integer, height As Integer, ParamArray colours() As Color) As String
        Dim gif As New List(Of Byte)(System.Text.Encoding.ASCII.GetBytes("GIF89a"))
        ' Width and height are each written as one low byte with a zero high byte, so sizes must
        ' stay below 256.
        gif.AddRange({CByte(width), 0, CByte(height), 0, &HF1, 0, 0})
        ' Four palette entries are always written. Missing colours are filled with black.
        For i = 0 To 3
            Dim c = If(i < colours.Length, colours(i), Color.Black)
            gif.AddRange({c.R, c.G, c.B})
        Next
        For frame = 0 To colours.Length - 1
            gif.AddRange({&H21, &HF9, 4, 0, 10, 0, 0, 0, &H2C, 0, 0, 0, 0, CByte(width), 0, CByte(height), 0, 0, 2})
            Dim data As New List(Of Byte)
            Dim bits = 0, count = 0
            Dim put = Sub(code As Integer)
                          ' Each 3-bit code is placed above the bits already pending, least
                          ' significant first. For the first two pixels of frame 0, put(4),
                          ' put(0), put(0) leaves 9 bits pending. That emits byte &H04 and keeps 1
                          ' bit.
                          bits = bits Or (code << count)
                          count += 3
                          While count >= 8
                              data.Add(CByte(bits And &HFF))
                              bits >>= 8
                              count -= 8
                          End While
                      End Sub
            For pixel = 0 To width * height - 1
                If pixel Mod 2 = 0 Then put(4)
                ' The frame number is used as the palette index, so frame n paints every pixel in
                ' colour n.
                put(frame)
            Next
            put(5)
            ' Any leftover bits fewer than eight are flushed as a final partial byte.
            If count > 0 Then data.Add(CByte(bits))
            ' Image data is split into sub-blocks of at most 255 bytes, each prefixed by its
            ' length. The zero after the loop ends the frame's data.
            For i = 0 To data.Count - 1 Step 255
                Dim block = data.Skip(i).Take(255).ToArray()
                gif.Add(CByte(block.Length))
                gif.AddRange(block)
            Next
            gif.Add(0)
        Next
        ' This byte is the GIF trailer that ends the file.
        gif.Add(&H3B)
        Dim file = Path.Combine(home, name)
        IO.File.WriteAllBytes(file, gif.ToArray())
        Return file
    End Function

    <Fact>
    Public Sub ShowsThePictureInAWindowOfItsSize()
        Start(MakePicture("red.png", 120, 80, Color.Red))
        Dim bounds = Geometry(FindWindow())
        Assert.Equal(New Size(120, 80), bounds.Size)
        ' The pause gives the window time to paint before its pixel is sampled.
        Thread.Sleep(500)
        Assert.Equal(Color.Red.ToArgb(), PixelAt(bounds.X + 10, bounds.Y + 10).ToArgb())
    End Sub
    <Fact>
    Public Sub PlaysTheFramesOfAnAnimatedPicture()
        ' Animation is turned on with a 200 ms interval. Thirty samples 100 ms apart span about
        ' three seconds, long enough to catch both frames.
        Seed("animation", "1", "Animation Interval", "200")
        Start(MakeGif("frames.gif", 60, 40, Color.Blue, Color.Yellow))
        Dim bounds = Geometry(FindWindow())
        Assert.Equal(New Size(60, 40), bounds.Size)
        Dim seen As New HashSet(Of Integer)
        For i = 1 To 30
            seen.Add(PixelAt(bounds.X + 10, bounds.Y + 10).ToArgb())
            Thread.Sleep(100)
        Next
        Assert.Contains(Color.Blue.ToArgb(), seen)
        Assert.Contains(Color.Yellow.ToArgb(), seen)
    End Sub

    <Fact>
    Public Sub DraggingMovesTheWindowAndTheNextStartOpensThere()
        Dim picture = MakePicture("red.png", 120, 80, Color.Red)
        Dim first = Start(picture)
        Dim id = FindWindow()
        Dim before = Geometry(id)
        Thread.Sleep(500)
        ' The drag starts inside the window and ends 50 pixels right and 40 pixels down, which is
        ' the offset asserted below.
        Xdotool(String.Format("mousemove {0} {1} mousedown 1 mousemove {2} {3} mouseup 1", before.X + 10, before.Y + 10, before.X + 60, before.Y + 50))
        Dim moved = Geometry(id)
        ' The window is polled for up to five seconds until its geometry changes.
        For i = 1 To 50
            If moved <> before Then Exit For
            Thread.Sleep(100)
            moved = Geometry(id)
        Next
        Assert.Equal(New Point(before.X + 50, before.Y + 40), moved.Location)
        For i = 1 To 100
            ' The test waits until the new Y appears in the stored values before killing the
            ' program. The second start can only reopen at the new place if that value was saved.
            If File.Exists(SettingsFile) AndAlso File.ReadAllText(SettingsFile).Contains(String.Format("{0}</value>", moved.Y)) Then Exit For
            Thread.Sleep(100)
        Next
        ' The second start shares the same HOME, so it reads the position the first run stored.
        first.Kill()
        first.WaitForExit()
        Start(picture)
        Assert.Equal(moved.Location, Geometry(FindWindow()).Location)
    End Sub

    <Fact>
    Public Sub OpensAtAStoredPositionOnTheScreenEdge()
        ' X = 0 puts the window flush against the left screen edge, and that position is expected
        ' to be kept as it is.
        Seed("X", "0", "Y", "50")
        Start(MakePicture("red.png", 120, 80, Color.Red))
        Assert.Equal(New Point(0, 50), Geometry(FindWindow()).Location)
    End Sub

    <Theory>
    <InlineData("0")>
    <InlineData("1")>
    Public Sub EndsByItselfWhenThePictureIsNotThere(animation As String)
        Seed("animation", animation)
        ' The program must end by itself within 20 seconds both with animation off and with it on.
        Assert.True(Start(Path.Combine(home, "missing.png")).WaitForExit(20000))
    End Sub
End Class
