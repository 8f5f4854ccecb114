/*
 * Defines a tab page that hosts a CAD drawing canvas. It registers the page under the ctlCAD
 * screen and exposes the canvas to the base page type.
 */
using Telbetra.Construction.Design.Shared.Enums;

namespace Telbetra.Construction.Design.Forms
{
    public partial class TabPage_CAD: TabPageData
    {
        public Controls.CanvasK3Tec Canvas;

        public TabPage_CAD()
            : base(TabPageBildschirm.ctlCAD)
        {
            InitializeComponent();

            // Runs after InitializeComponent, so Name and Size here replace the designer values,
            // 784x472 becoming 1002x618.
            this.SuspendLayout();
            //
            //TabPage_CAD
            //
            this.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Location = new System.Drawing.Point(3, 3);
            this.Name = "conK3TecCAD";
            this.Size = new System.Drawing.Size(1002, 618);
            this.TabIndex = 0;
            this.ResumeLayout(false);
        }
        /// <summary>
        /// Hands the CanvasK3Tec to callers as the base Canvas type.
        /// </summary>
        public override Construction.Design.Controls.Canvas GetCanvas()
        {
            return (this.Canvas);
        }
        public override void OnEnter()
        {
            // The call is forwarded only when a canvas exists.
            if (this.Canvas != null)
            {
                this.Canvas.OnEnter();
            }
        }
    }
}
