Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Shows Form1 as the program does (its Load checks and repairs the settings) on settings seeded
''' in this user's Mono registry.
''' </summary>
Public Class SettingsCheckTests
    Implements IDisposable

    ''' <summary>
    ''' The full key path is used by Registry.SetValue and Registry.GetValue. The constructor and
    ''' Dispose use the relative subkey under CurrentUser.
    ''' </summary>
    Private Const Key As String = "HKEY_CURRENT_USER\Software\belrevik happy new year"

    Public Sub New()
        ' The key is removed before and after each test so every run starts with no stored values.
        ' Passing False avoids an error when the key is absent.
        Registry.CurrentUser.DeleteSubKeyTree("Software\belrevik happy new year", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree("Software\belrevik happy new year", False)
    End Sub

    Private Shared Sub Seed(ParamArray values() As Object)
        For i = 0 To values.Length - 1 Step 2
            ' Integer arguments are boxed, so each value is stored as a DWORD.
            Registry.SetValue(Key, CStr(values(i)), values(i + 1))
        Next
    End Sub

    Private Shared Function Stored(name As String) As Object
        ' Nothing is returned when a value is missing.
        Return Registry.GetValue(Key, name, Nothing)
    End Function

    ''' <summary>Shows the window, lets its Load run, and returns the label's text once the bar is full.</summary>
    Private Shared Function RunCheck() As String
        Using form As New Form1()
            form.Show()
            Application.DoEvents()
            Dim bar = CType(form.Controls("ProgressBar1"), ProgressBar)
            ' The check must have finished, with the bar full, after one DoEvents pass.
            Assert.Equal(bar.Maximum, bar.Value)
            Return form.Controls("Label1").Text
        End Using
    End Function

    <Fact>
    Public Sub RewritesMissingAndOutOfRangeValuesWithTheirDefaults()
        ' Four seeded values are out of range, and "Animation Interval" is absent. Only "opacity
        ' snow" at 128 is valid and expected to stay unchanged.
        Seed("opacity pick", 5, "speed snow", 150, "animation", 7, "opacity snow", 128,
             "X", Screen.PrimaryScreen.WorkingArea.Width + 100)
        ' The longer message, with its added suffix, is expected when anything was repaired.
        Assert.Equal("Проверка окончена., ошибки устранены", RunCheck())
        Assert.Equal(255, Stored("opacity pick"))
        Assert.Equal(100, Stored("speed snow"))
        Assert.Equal(0, Stored("animation"))
        Assert.Equal(500, Stored("Animation Interval"))
        Assert.Equal(200, Stored("X"))
        Assert.Equal(128, Stored("opacity snow"))
    End Sub

    <Theory>
    <InlineData(1, 300, 50, 10)>
    <InlineData(0, 0, 0, 0)>
    Public Sub LeavesValuesInRangeAsTheyAre(flag As Integer, interval As Integer, speed As Integer, position As Integer)
        ' Both rows hold values expected to be valid, including all zeros. Y is always twice X.
        Dim values() As Object = {"animation", flag, "Animation Interval", interval, "FormJalvezo", flag, "opacity pick", 100,
                                  "opacity snow", 120, "speed snow", speed, "topmost pick", flag, "topmost snow", flag, "X", position, "Y", position * 2}
        Seed(values)
        ' The plain message means nothing needed repair.
        Assert.Equal("Проверка окончена.", RunCheck())
        For i = 0 To values.Length - 1 Step 2
            ' Every seeded value must read back exactly as it was written.
            Assert.Equal(values(i + 1), Stored(CStr(values(i))))
        Next
    End Sub
End Class
