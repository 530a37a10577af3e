''' <summary>
''' Makes sure the program's per-user settings under the HKCU "belrevik happy new year" registry key
''' exist and are in range, and checks a remote text file to see whether an update is offered. On
''' load, the form starts a hidden WebBrowser download, then runs prover, which writes a default for
''' each setting that is missing or out of range and sets the shared flag oshib when it changes
''' anything. The DocumentCompleted handler stores the download result in the shared field up, and
''' update_software turns that field into 1 or 0. Both Form1_Load and the handler use that value to
''' offer the update page.
''' </summary>
Public Class Form1
    Dim output_file As String
    ''' <summary>
    ''' Holds "yes" only after DocumentCompleted has read that exact body text, so it stays empty
    ''' until the page has finished loading.
    ''' </summary>
    Dim up As String
    ''' <summary>
    ''' Repair flag: set to 1 by prover whenever it writes any registry value, and never set back to
    ''' 0 in this class, so one repair is enough for the load status text to mention fixes.
    ''' </summary>
    Dim oshib As UInt16 = 0
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WebBrowser1.Hide()
        ' Navigate is asynchronous, so the update answer arrives later through
        ' WebBrowser1_DocumentCompleted and not before the next lines run.
        WebBrowser1.Navigate("http://updates.example/mhny/2_3/update.txt")
        WebBrowser1.Refresh(WebBrowserRefreshOption.Completely)

        prover()
        Label1.Text = "Проверка окончена."

        ' This check sees up = "yes" only if the page has already completed, and otherwise the
        ' DocumentCompleted handler makes the offer when the page arrives.
        If (update_software() = 1) Then
            If MsgBox("Доступна новая версия" & vbNewLine & "Обновить ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    ' Process.Start with a URL opens it through the shell's default handler, and
                    ' any failure is swallowed so that loading the form still finishes.
                    System.Diagnostics.Process.Start("http://updates.example/index/belrevik_happy_new_year/0-11")
                Catch ex As Exception

                End Try
            End If
        End If
        If oshib = 1 Then
            Label1.Text += ", ошибки устранены"
        End If
        ' Centres the label once its text is final. For example, a form width of 401 and a label
        ' width of 120 give 200.5 - 60 = 140.5, which the implicit conversion to Integer rounds to
        ' even: 140.
        Label1.Left = Me.Width / 2 - Label1.Width / 2
        ProgressBar1.Style = ProgressBarStyle.Blocks
        ProgressBar1.Value = 100
    End Sub
    ''' <summary>
    ''' Each setting is handled in the same order: if it is missing, the default is written, and
    ''' then values outside the range are reset to that same default. Every write sets oshib to 1.
    ''' Because the missing check comes first, the range comparisons that follow always read a
    ''' stored value. GetValue returns Object, so the numeric comparisons are late-bound.
    ''' </summary>
    Private Sub prover()
        Label1.Text = "Проверка реестра"
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "animation", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "animation", 0)
            oshib = 1
        End If
        ' Uses non-short-circuit And with two reads, so any stored value other than 0 or 1 (for
        ' example 2) is reset to 0.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "animation", Nothing) <> 0 And My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "animation", Nothing) <> 1 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "animation", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Animation Interval", Nothing) Is Nothing Then
            ' The allowed range is 0 to 10000 and the default is 500, written explicitly as a
            ' DWord. A stored 20000 fails the next check and goes back to 500.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Animation Interval", 500, Microsoft.Win32.RegistryValueKind.DWord)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Animation Interval", Nothing) > 10000 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Animation Interval", 500, Microsoft.Win32.RegistryValueKind.DWord)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Animation Interval", Nothing) < 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Animation Interval", 500, Microsoft.Win32.RegistryValueKind.DWord)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "FormJalvezo", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "FormJalvezo", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "FormJalvezo", Nothing) > 1 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "FormJalvezo", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "FormJalvezo", Nothing) < 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "FormJalvezo", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", 255)
            oshib = 1
        End If
        ' Both opacity settings are kept between 10 and 255 and both defaults are 255. For
        ' example, a stored 5 is below 10, so it is rewritten as 255 and marked as repaired.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", Nothing) > 255 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", 255)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", Nothing) < 10 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity pick", 255)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity snow", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity snow", 255)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity snow", Nothing) > 255 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity snow", 255)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity snow", Nothing) < 10 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "opacity snow", 255)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "speed snow", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "speed snow", 100)
            oshib = 1
        End If
        ' The speed is kept within 0 to 100, and both the missing case and the out-of-range case
        ' go back to 100.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "speed snow", Nothing) < 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "speed snow", 100)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "speed snow", Nothing) > 100 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "speed snow", 100)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost pick", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost pick", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost pick", Nothing) > 1 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost pick", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost pick", Nothing) < 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost pick", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost snow", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost snow", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost snow", Nothing) > 1 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost snow", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost snow", Nothing) < 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "topmost snow", 0)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", 200)
            oshib = 1
        End If
        ' The position is checked against the primary screen's current working area. On a working
        ' area 1920 pixels wide, a stored X of 3000 is reset to 200, while 1920 itself passes
        ' because the test is strictly greater than.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Nothing) > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", 200)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", Nothing) < 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "X", 200)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", 200)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Nothing) > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", 200)
            oshib = 1
        End If
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", Nothing) < 0 Then
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\belrevik happy new year", "Y", 200)
            oshib = 1
        End If
    End Sub
    ''' <summary>
    ''' Has no As clause, so it returns the UInt16 boxed as Object. Callers compare it with 1
    ''' through late binding, and it gives 1 only when up is exactly "yes", which is case-sensitive.
    ''' </summary>
    Private Function update_software()
        Dim updt As UInt16 = 0
        If up = "yes" Then
            updt = 1
        End If
        Return updt
    End Function

    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        ' The comparison is exact, so a body of "yes " with whitespace or "Yes" leaves up
        ' unchanged and no offer is made.
        If WebBrowser1.Document.Body.InnerText = "yes" Then
            up = "yes"
        End If
        ' Runs again each time a document completes, so every completed load that leaves up at
        ' "yes" shows the prompt again.
        If update_software() = 1 Then
            If MsgBox("Доступна новая версия" & vbNewLine & "Обновить ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    System.Diagnostics.Process.Start("http://updates.example/index/belrevik_happy_new_year/0-11")
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub
End Class
