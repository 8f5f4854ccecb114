using System.ComponentModel;

namespace Telbetra.Construction.Design.Forms
{
    public partial class TabPage_CAD
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private IContainer components = null;

        /// <summary> 
        /// Alle verwendeten Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (!IsDisposed)
            {
                try
                {
                    if (disposing && (components != null))
                        components.Dispose();
                }
                catch
                {
                }
                finally
                {
                    base.Dispose(disposing);
                }
            }
        }
        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.Canvas = new Telbetra.Construction.Design.Controls.CanvasK3Tec(Telbetra.Construction.Design.Controls.Canvas.EnuDrawingAreaType.AreaSketch, false);
            this.Canvas.SetUseCursorForK3Tec(false);
            this.Canvas.SetCADGridSnapSettings(Telbetra.Construction.Design.Controls.Canvas.EnuCadGridSnapSettings.HideGridWhenSnapping);
            this.Canvas.SuspendLayout();
            this.SuspendLayout();
            // 
            // Canvas
            // 
            this.Canvas.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Canvas.Name = "Canvas";
            this.Canvas.TabIndex = 0;
            //
            //this
            //
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Controls.Add(this.Canvas);
            this.Name = "TabPage_CAD";
            this.Size = new System.Drawing.Size(784, 472);
            this.Canvas.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
