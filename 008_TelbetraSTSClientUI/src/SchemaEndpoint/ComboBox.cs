using System.Linq;
using System.Windows.Forms;

using Telbetra.Framework;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.UI;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;

namespace Telbetra.STS.Client.UI.SchemaEndpoint
{
    /// <summary>
    /// Provides a customized <see cref="ComboBox"/> to represent schema endpoints on client side.
    /// </summary>
    public class ComboBox : Shared.UI.SchemaEndpoint.ComboBox<IClientSchemaEndpoint>
    {
        #region Private fields

        /// <summary>
        /// Indicates the container for the components.  
        /// This member is required by the Designer.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        #endregion Private fields
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="ComboBox"/> class.
        /// </summary>
        public ComboBox()
        {
            // Builds the designer layout; item list and selection are filled by the owning view,
            // not here.
            InitializeComponent();
        }

        #endregion Constructors
        #region Methods

        /// <summary>
        /// Releases the unmanaged resources and optionally releases the managed resources used by this instance.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // Only the managed path releases the designer container, since a finalizer must not
            // touch other managed objects.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            // Always forwarded so the underlying window handle is released on both paths.
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// This is a Windows Form Designer generated method.
        /// It is called from within the constructor to initialize the control.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // ComboBox
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.Name = "ComboBox";
            this.Size = new System.Drawing.Size(258, 21);
            this.ResumeLayout(false);
        }
        #endregion Windows Form Designer generated code

        #endregion Methods
    }
}
