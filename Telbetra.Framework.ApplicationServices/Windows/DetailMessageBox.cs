using System;
using System.Drawing;
using System.Windows.Forms;

namespace Telbetra.Framework.ApplicationServices.Windows
{
    /// <summary>
    /// Options of the <see cref="DetailMessageBox"/>.
    /// </summary>
    [Flags]
    public enum DetailMessageBoxOptions
    {
        /// <summary>No option.</summary>
        None = 0
    }

    /// <summary>
    /// A message box whose details (e.g. an exception text) can be shown on demand, with an optional help link.
    /// </summary>
    public static class DetailMessageBox
    {
        /// <summary>
        /// Shows the message modally and returns OK when it is closed.
        /// </summary>
        /// <param name="caption">The window title.</param>
        /// <param name="message">The message.</param>
        /// <param name="details">The detail lines, shown when the user asks for them.</param>
        /// <param name="icon">The icon beside the message.</param>
        /// <param name="options">Options.</param>
        /// <param name="helpUrl">The address the help link shows; none when empty.</param>
        public static DialogResult Show(string caption, string message, string[] details, MessageBoxIcon icon, DetailMessageBoxOptions options, string helpUrl)
        {
            using (var form = new Form())
            {
                form.Text = caption;
                form.FormBorderStyle = FormBorderStyle.FixedDialog;
                form.StartPosition = FormStartPosition.CenterScreen;
                form.MinimizeBox = false;
                form.MaximizeBox = false;
                form.ShowInTaskbar = false;
                form.ClientSize = new Size(460, 150);

                var picture = new PictureBox { Location = new Point(12, 12), Size = new Size(32, 32), Image = GetIcon(icon) };
                var text = new Label { Location = new Point(56, 12), Size = new Size(392, 80), Text = message };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(373, 112), Size = new Size(75, 25) };
                var detailButton = new Button { Text = "Details >>", Location = new Point(12, 112), Size = new Size(90, 25) };
                var detailBox = new TextBox
                {
                    Multiline = true,
                    ReadOnly = true,
                    ScrollBars = ScrollBars.Both,
                    WordWrap = false,
                    Location = new Point(12, 148),
                    Size = new Size(436, 180),
                    Visible = false,
                    Text = details == null ? string.Empty : string.Join(System.Environment.NewLine, details)
                };
                detailButton.Enabled = detailBox.Text.Length > 0;
                detailButton.Click += delegate
                {
                    bool show = form.ClientSize.Height < 200;
                    form.ClientSize = new Size(460, show ? 340 : 150);
                    detailBox.Visible = show;
                    detailButton.Text = show ? "Details <<" : "Details >>";
                };
                form.Controls.AddRange(new Control[] { picture, text, ok, detailButton, detailBox });

                if (!string.IsNullOrEmpty(helpUrl))
                {
                    // Offline the address is only shown; nothing is opened.
                    var help = new LinkLabel { Text = "Hilfe", Location = new Point(120, 117), AutoSize = true };
                    help.LinkClicked += delegate { MessageBox.Show(form, helpUrl, caption); };
                    form.Controls.Add(help);
                }

                form.AcceptButton = ok;
                return form.ShowDialog();
            }
        }

        private static Image GetIcon(MessageBoxIcon icon)
        {
            switch (icon)
            {
                case MessageBoxIcon.Error: return SystemIcons.Error.ToBitmap();
                case MessageBoxIcon.Warning: return SystemIcons.Warning.ToBitmap();
                case MessageBoxIcon.Question: return SystemIcons.Question.ToBitmap();
                case MessageBoxIcon.Information: return SystemIcons.Information.ToBitmap();
                default: return null;
            }
        }
    }
}
