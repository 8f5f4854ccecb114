/*
 * Base for status bar items: a command UI element whose Image reads the program image number and
 * writes it as the command's Program image index.
 */
using Telbetra.Construction.Design.Forms.Command;
using Telbetra.Construction.Design.Shared.Enums;

namespace Telbetra.Construction.Design.Forms.Proxy
{

    public abstract class StatusBarItemProxy : CmdUiElement
    {

        #region Properties

        public Enu_ImageNrProg Image
        {
            get { return GetImageNrProgram(); }
            set { SetImageIndex(Enu_CmdImageType.Program, (int)value); }
        }

        #endregion

        protected StatusBarItemProxy() { }

    }

}
