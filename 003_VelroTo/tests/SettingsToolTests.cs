/*
 * Tests the settings form in two ways. Most tests create Form1 directly and compare its check
 * boxes, text boxes and buttons with the current user's Run registry key. The theory starts the
 * built tool under mono with HOME set to a temporary folder. It drives the tool through xdotool,
 * finding windows by exact title and clicking controls at their designer positions scaled to the
 * real window. The constructor makes that folder with a 160×120 PNG, and Dispose kills the tool
 * and any helper processes, then deletes the folder.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;
using VelroTo;
using Xunit;

/// <summary>
/// Shows Form1 as the program does, in-process on the test host's own Mono registry, or runs the
/// built tool beside its helpers and clicks it with xdotool.
/// </summary>
public class SettingsToolTests : IDisposable
{
    private const string RunKey = @"Software\Microsoft\Windows\CurrentVersion\Run";
    private const string SnowEntry = "Снег(belrevik happy new year)";
    private const string TreeEntry = "Изображение(belrevik happy new year)";
    /// <summary>
    /// xUnit creates a new instance for each test, so each test gets its own folder and, in the
    /// process test, its own HOME.
    /// </summary>
    private readonly string home = Path.Combine(Path.GetTempPath(), "tool-" + Guid.NewGuid().ToString("N"));
    private readonly string picture;
    private Process tool;

    public SettingsToolTests()
    {
        Directory.CreateDirectory(home);
        picture = Path.Combine(home, "picture.png");
        // A blank bitmap is enough, because the tests only need an existing, readable image path.
        using (var bitmap = new Bitmap(160, 120))
            bitmap.Save(picture, ImageFormat.Png);
    }

    public void Dispose()
    {
        // Kill throws on a process that has already exited, so the check comes first.
        if (tool != null && !tool.HasExited)
            tool.Kill();
        // The test holds no handle to helpers that the tool starts, so they are found and killed
        // by process name.
        foreach (var name in new[] { "belrevik happy new year", "belrevik happy new year snow" })
            foreach (var helper in Process.GetProcessesByName(name))
                helper.Kill();
        Directory.Delete(home, true);
    }

    private static Form1 ShowTool()
    {
        var form = new Form1();
        form.Show();
        // Pumps the messages queued by Show before the test reads or changes controls.
        Application.DoEvents();
        return form;
    }

    private static Form OpenAbout(Form1 form)
    {
        ((Button)form.Controls["Button7"]).PerformClick();
        Application.DoEvents();
        // Null if no form by that name is open.
        return Application.OpenForms["AboutBox1"];
    }

    [Fact]
    public void CheckBoxesShowAndWriteTheRunEntries()
    {
        // Sets up a known state: the snow entry is present and the tree entry is absent. Passing
        // false lets the delete pass when the value does not exist.
        using (var run = Registry.CurrentUser.CreateSubKey(RunKey))
        {
            run.SetValue(SnowEntry, "stored");
            run.DeleteValue(TreeEntry, false);
        }
        using (var form = ShowTool())
        {
            var snow = (CheckBox)form.Controls["CheckBox1"];
            var tree = (CheckBox)form.Controls["CheckBox2"];
            Assert.True(snow.Checked);
            Assert.False(tree.Checked);
            Assert.Equal("stored", Registry.CurrentUser.OpenSubKey(RunKey).GetValue(SnowEntry));

            // The path goes in before the box is ticked, because the entry written on ticking ends
            // with this path.
            form.Controls["TextBox2"].Text = picture;
            tree.Checked = true;
            snow.Checked = false;
        }
        // The expected command joins the assembly folder and the helper name with a backslash,
        // quotes it, then appends the picture path unquoted, e.g. "\"/out\\belrevik happy new
        // year.exe\" /tmp/tool-…/picture.png".
        var beside = Path.GetDirectoryName(typeof(Form1).Assembly.Location);
        using (var run = Registry.CurrentUser.OpenSubKey(RunKey))
        {
            Assert.Null(run.GetValue(SnowEntry));
            Assert.Equal("\"" + beside + "\\belrevik happy new year.exe\" " + picture, run.GetValue(TreeEntry));
        }
    }

    [Fact]
    public void StartIsEnabledOnlyWhileThePathNamesAFile()
    {
        using (var form = ShowTool())
        {
            var path = form.Controls["TextBox1"];
            var start = form.Controls["Button1"];
            Assert.False(start.Enabled);
            path.Text = picture;
            Assert.True(start.Enabled);
            // Appending ".missing" names no file, so Start must turn off again on this text
            // change.
            path.Text = picture + ".missing";
            Assert.False(start.Enabled);
        }
    }

    [Fact]
    public void AboutBoxShowsNameAndVersionAndOpensAgain()
    {
        using (var form = ShowTool())
        {
            var about = OpenAbout(form);
            Assert.Equal("О программе VelroTo", about.Text);
            Assert.Equal("VelroTo", about.Controls["Label2"].Text);
            Assert.Equal("Версия " + typeof(Form1).Assembly.GetName().Version, about.Controls["Label3"].Text);
            ((Button)about.Controls["OKButton"]).PerformClick();
            Application.DoEvents();
            var again = OpenAbout(form);
            // After OK closes the first box, a new, visible box must open rather than the old one.
            Assert.NotSame(about, again);
            Assert.True(again.Visible);
            again.Close();
        }
    }

    private static string Xdotool(string args)
    {
        var info = new ProcessStartInfo("xdotool", args) { UseShellExecute = false, RedirectStandardOutput = true };
        using (var p = Process.Start(info))
        {
            // The output is read before WaitForExit so that a full pipe cannot block the child
            // while the test waits on it.
            var output = p.StandardOutput.ReadToEnd();
            p.WaitForExit();
            return output.Trim();
        }
    }

    /// <summary>The id of the window of this exact name once it shows, or null once it has gone.</summary>
    private static string WaitForWindow(string name, bool shown)
    {
        for (var i = 0; i < 100; i++)
        {
            // The ^ and $ anchors make the title match whole, not as part of a longer one.
            var id = Xdotool("search --onlyvisible --name \"^" + name + "$\"");
            // Returns as soon as visibility matches the wanted state, taking the first id if
            // several match. 100 tries of 100 ms give about ten seconds before the timeout.
            if ((id != "") == shown)
                return shown ? id.Split('\n')[0] : null;
            Thread.Sleep(100);
        }
        throw new TimeoutException(name + (shown ? " did not show" : " did not end"));
    }

    private static Size WindowSize(string window)
    {
        // The --shell output lists WINDOW, X, Y, WIDTH and HEIGHT lines. Cutting "WIDTH=" (6
        // characters) and "HEIGHT=" (7 characters) leaves the numbers.
        var shell = Xdotool("getwindowgeometry --shell " + window).Split('\n');
        return new Size(int.Parse(shell[3].Substring(6)), int.Parse(shell[4].Substring(7)));
    }

    /// <summary>Clicks the middle of the tool's control: its place in the designer, scaled as the window is.</summary>
    private static void Click(string window, string control)
    {
        var size = WindowSize(window);
        using (var layout = new Form1())
        {
            var bounds = layout.Controls[control].Bounds;
            // Multiplying before dividing keeps integer precision. For example, a centre of 50 in
            // a 400-wide design shown in an 800-wide window gives 50*800/400 = 100.
            var x = (bounds.X + bounds.Width / 2) * size.Width / layout.ClientSize.Width;
            var y = (bounds.Y + bounds.Height / 2) * size.Height / layout.ClientSize.Height;
            Xdotool(string.Format("mousemove --window {0} {1} {2} click 1", window, x, y));
        }
        Thread.Sleep(300);
    }

    [Theory]
    [InlineData("PictureBox1", "Button1", "Button5", "belrevik happy new year snow")]
    [InlineData("PictureBox2", "Button4", "Button6", "belrevik happy new year")]
    public void StartsTheHelperWithThePictureAndEndsIt(string pictureBox, string start, string close, string helper)
    {
        // The tool runs from the test output folder. MONO_IOMAP=all makes Mono ignore case and
        // accept backslashes in file paths. HOME keeps the tool's per-user data inside the
        // temporary folder.
        var info = new ProcessStartInfo("mono", "VelroTo.exe") { UseShellExecute = false, WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory };
        info.EnvironmentVariables["HOME"] = home;
        info.EnvironmentVariables["MONO_IOMAP"] = "all";
        tool = Process.Start(info);
        var window = WaitForWindow("Setting belrevik happy new year", true);
        // The window can show before its controls are laid out, so clicks wait a little longer.
        Thread.Sleep(500);
        Click(window, pictureBox);
        Click(window, start);
        var shown = WaitForWindow(helper, true);
        Assert.Equal(40, WindowSize(shown).Height);
        Xdotool("windowmove " + shown + " 800 600");
        Click(window, close);
        // Passes only once no visible window with the helper's title remains, so the close button
        // must have ended it.
        WaitForWindow(helper, false);
    }
}
