// Stand-in for "belrevik happy new year snow.exe", the separate snow program that the settings tool
// (003_VelroTo) starts and ends. It is not part of this source: this plain program only shows the
// picture it is given in a window until it is closed or ended.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SnowStandIn
{
    internal static class Program
    {
        [STAThread]
        private static void Main(string[] args)
        {
            // The settings tool passes the picture's path unquoted, so a path with spaces arrives
            // in several parts.
            var image = Image.FromFile(string.Join(" ", args));
            var form = new Form { Text = "belrevik happy new year snow", ClientSize = image.Size };
            form.Controls.Add(new PictureBox { Image = image, Dock = DockStyle.Fill });
            Application.Run(form);
        }
    }
}
