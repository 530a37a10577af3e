/*
 * Starts the program through the Visual Basic application framework. MyProject holds one Computer
 * and one MyApplication for the whole run. Main runs that same application. Through
 * OnCreateMainForm the framework builds Form1 as the main form, and the run ends when that form
 * closes. Forms.AboutBox1 hands out a single shared about box and builds a new one when needed.
 */
using System;
using Microsoft.VisualBasic.ApplicationServices;
using Microsoft.VisualBasic.Devices;

namespace VelroTo.My
{
    /// <summary>
    /// The program's My objects: the computer, the application and the forms it opens.
    /// </summary>
    internal static class MyProject
    {
        private static readonly Computer computer = new Computer();
        /// <summary>
        /// Built in the static initializer, so Main and every other caller of MyProject.Application
        /// reach this one instance.
        /// </summary>
        private static readonly MyApplication application = new MyApplication();

        internal static Computer Computer
        {
            get { return computer; }
        }

        internal static MyApplication Application
        {
            get { return application; }
        }

        internal static class Forms
        {
            private static AboutBox1 aboutBox1;

            /// <summary>
            /// One shared about box, made anew once the last one was closed.
            /// </summary>
            internal static AboutBox1 AboutBox1
            {
                get
                {
                    // A disposed form cannot be shown again, so a box that was closed and disposed
                    // is replaced by a fresh one.
                    if (aboutBox1 == null || aboutBox1.IsDisposed)
                        aboutBox1 = new AboutBox1();
                    return aboutBox1;
                }
            }
        }
    }

    internal sealed class MyApplication : WindowsFormsApplicationBase
    {
        public MyApplication() : base(AuthenticationMode.Windows)
        {
            IsSingleInstance = false;
            EnableVisualStyles = true;
            SaveMySettingsOnExit = true;
            // The run ends as soon as Form1 closes, even if other forms such as the about box are
            // still open.
            ShutdownStyle = ShutdownMode.AfterMainFormCloses;
        }

        protected override void OnCreateMainForm()
        {
            // The framework calls this during Run, before it shows the main form.
            MainForm = new Form1();
        }

        /// <summary>
        /// Windows Forms needs a single-threaded apartment for its dialogs and clipboard.
        /// </summary>
        [STAThread]
        internal static void Main(string[] args)
        {
            MyProject.Application.Run(args);
        }
    }
}
