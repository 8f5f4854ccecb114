/*
 * A toolbar button or separator, handled as a command UI element. The command-ID constructor makes
 * a button with a primary ID and an optional secondary ID, which defaults to 0. ImageIndex reads
 * the image number and writes it as the Toolbar image index.
 */
using Telbetra.Construction.Design.Forms.Command;

namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class ToolBarButtonProxy : ToolBarItemProxy
    {

        public enum EnuType
        {
            Unknown = 0,
            Button = 1,
            Separator = 2
        }

        #region Properties

        public int ImageIndex
        {
            get { return GetImageNr(); }
            set { SetImageIndex(Enu_CmdImageType.Toolbar, value); }
        }

        #endregion


        #region Fields
        EnuType m_Type;
        #endregion

        /// <summary>
        /// This constructor sets no command ID.
        /// </summary>
        public ToolBarButtonProxy(EnuType type) { m_Type = type; }
        public ToolBarButtonProxy(int cmdId, int cmdId2 = 0) { m_Type = EnuType.Button; ID = cmdId; ID2 = cmdId2; }

    }

}
