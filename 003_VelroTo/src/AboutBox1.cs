/*
 * Shows a fixed-size About dialog that, on load, fills its caption, product label and version
 * label from the application's assembly info, and opens a web page from each of two link labels.
 * InitializeComponent creates each control and assigns it through a wrapper property. Those
 * property setters attach the Click and LinkClicked handlers, so a control only raises its handler
 * when assigned through its property. The OK button closes the form. It is also the CancelButton,
 * so pressing Escape closes the dialog as well.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace VelroTo
{
    [DesignerGenerated()]
    public sealed class AboutBox1 : Form
    {
        // Form overrides dispose to clean up the component list.
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            // The component list is disposed only on explicit disposal; the finally block ensures
            // the base Form still releases its resources if that call throws.
            try
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// InitializeComponent never assigns this container, so it stays null and Dispose skips it.
        /// </summary>
        private IContainer components;
        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            OKButton = new Button();
            PictureBox1 = new PictureBox();
            LinkLabel1 = new LinkLabel();
            Label1 = new Label();
            LinkLabel2 = new LinkLabel();
            Label2 = new Label();
            Label3 = new Label();
            ((ISupportInitialize)PictureBox1).BeginInit();
            SuspendLayout();
            OKButton.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            OKButton.DialogResult = DialogResult.Cancel;
            OKButton.Location = new Point(253, 165);
            OKButton.Name = "OKButton";
            OKButton.Size = new Size(75, 22);
            OKButton.TabIndex = 0;
            OKButton.Text = "&ОК";
            PictureBox1.Image = VelroTo.My.Resources.Resources.tree;
            PictureBox1.Location = new Point(1, -2);
            PictureBox1.Name = "PictureBox1";
            PictureBox1.Size = new Size(138, 149);
            PictureBox1.TabIndex = 1;
            PictureBox1.TabStop = false;
            LinkLabel1.AutoSize = true;
            LinkLabel1.Location = new Point(191, 73);
            LinkLabel1.Name = "LinkLabel1";
            LinkLabel1.Size = new Size(86, 13);
            LinkLabel1.TabIndex = 2;
            LinkLabel1.TabStop = true;
            LinkLabel1.Text = "Иван Петров";
            Label1.AutoSize = true;
            Label1.Location = new Point(145, 73);
            Label1.Name = "Label1";
            Label1.Size = new Size(40, 13);
            Label1.TabIndex = 3;
            Label1.Text = "Автор:";
            LinkLabel2.AutoSize = true;
            LinkLabel2.Location = new Point(12, 177);
            LinkLabel2.Name = "LinkLabel2";
            LinkLabel2.Size = new Size(77, 13);
            LinkLabel2.TabIndex = 4;
            LinkLabel2.TabStop = true;
            LinkLabel2.Text = "belrevik software";
            Label2.AutoSize = true;
            Label2.Location = new Point(146, 13);
            Label2.Name = "Label2";
            Label2.Size = new Size(78, 13);
            Label2.TabIndex = 5;
            Label2.Text = "Имя продукта";
            Label3.AutoSize = true;
            Label3.Location = new Point(146, 42);
            Label3.Name = "Label3";
            Label3.Size = new Size(44, 13);
            Label3.TabIndex = 6;
            Label3.Text = "Версия";
            AutoScaleDimensions = new SizeF(6.0f, 13.0f);
            AutoScaleMode = AutoScaleMode.Font;
            CancelButton = OKButton;
            ClientSize = new Size(353, 199);
            Controls.Add(Label3);
            Controls.Add(Label2);
            Controls.Add(LinkLabel2);
            Controls.Add(Label1);
            Controls.Add(PictureBox1);
            Controls.Add(LinkLabel1);
            Controls.Add(OKButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "AboutBox1";
            Padding = new Padding(9);
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = "AboutBox1";
            ((ISupportInitialize)PictureBox1).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        /// <summary>
        /// Each assignment moves the Click handler from the old button to the new one, so exactly
        /// one live button closes the form.
        /// </summary>
        internal Button OKButton
        {
            [DebuggerNonUserCode()]
            get
            {
                return _OKButton;
            }

            // Synchronized locks on the form instance, so concurrent assignments cannot interleave
            // the detach and attach steps.
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                EventHandler eventHandler = OKButton_Click;
                // Detaching first stops a replaced button from still closing this form.
                if (_OKButton != null)
                {
                    _OKButton.Click -= eventHandler;
                }

                _OKButton = value;
                // Assigning null leaves no button wired.
                if (_OKButton != null)
                {
                    _OKButton.Click += eventHandler;
                }
            }
        }

        private Button _OKButton;
        internal PictureBox PictureBox1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _PictureBox1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _PictureBox1 = value;
            }
        }

        private PictureBox _PictureBox1;
        internal LinkLabel LinkLabel1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _LinkLabel1;
            }

            // Same locking as the OKButton setter.
            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                // Same detach-then-attach pattern as OKButton, applied to the LinkClicked event
                // that opens the first page.
                LinkLabelLinkClickedEventHandler eventHandler = LinkLabel1_LinkClicked;
                if (_LinkLabel1 != null)
                {
                    _LinkLabel1.LinkClicked -= eventHandler;
                }

                _LinkLabel1 = value;
                if (_LinkLabel1 != null)
                {
                    _LinkLabel1.LinkClicked += eventHandler;
                }
            }
        }

        private LinkLabel _LinkLabel1;
        internal Label Label1
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Label1;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Label1 = value;
            }
        }

        private Label _Label1;
        internal LinkLabel LinkLabel2
        {
            [DebuggerNonUserCode()]
            get
            {
                return _LinkLabel2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                // Rewires LinkClicked for the second link in the same way.
                LinkLabelLinkClickedEventHandler eventHandler = LinkLabel2_LinkClicked;
                if (_LinkLabel2 != null)
                {
                    _LinkLabel2.LinkClicked -= eventHandler;
                }

                _LinkLabel2 = value;
                if (_LinkLabel2 != null)
                {
                    _LinkLabel2.LinkClicked += eventHandler;
                }
            }
        }

        private LinkLabel _LinkLabel2;
        internal Label Label2
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Label2;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Label2 = value;
            }
        }

        private Label _Label2;
        internal Label Label3
        {
            [DebuggerNonUserCode()]
            get
            {
                return _Label3;
            }

            [MethodImpl(MethodImplOptions.Synchronized)]
            [DebuggerNonUserCode()]
            set
            {
                _Label3 = value;
            }
        }

        private Label _Label3;

        [DebuggerNonUserCode()]
        public AboutBox1() : base()
        {
            // Subscribing before InitializeComponent is harmless, because Load is raised only when
            // the form is first shown, after construction.
            Load += AboutBox1_Load;
            // This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        private void AboutBox1_Load(object sender, EventArgs e)
        {
            // Uses the assembly Title when it is non-empty, otherwise the assembly name with any
            // extension stripped. For example, an empty Title and the AssemblyName "VelroTo"
            // produce the caption prefix followed by VelroTo.
            Text = string.Format("О программе {0}", My.MyProject.Application.Info.Title != "" ? My.MyProject.Application.Info.Title : System.IO.Path.GetFileNameWithoutExtension(My.MyProject.Application.Info.AssemblyName));
            Label2.Text = My.MyProject.Application.Info.ProductName;
            // Info.Version comes from the assembly, so ToString yields a dotted form such as
            // 1.0.0.0.
            Label3.Text = string.Format("Версия {0}", My.MyProject.Application.Info.Version.ToString());
        }

        private void OKButton_Click(object sender, EventArgs e)
        {
            // When the dialog is shown modally, closing it returns the button's Cancel result to
            // the caller.
            Close();
        }

        private void TableLayoutPanel_Paint(object sender, PaintEventArgs e)
        {
        }

        private void LinkLabel1_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // The address is passed to Process.Start, which opens it through the shell. Any
                // exception is caught and discarded, so the dialog stays open without any message.
                Process.Start("http://profile.example/author");
            }
            catch (Exception ex)
            {
            }
        }

        private void LinkLabel2_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            try
            {
                // Follows the same launch-and-catch pattern as the first link, for the second
                // address.
                Process.Start("http://software.example/");
            }
            catch (Exception ex)
            {
            }
        }
    }
}
