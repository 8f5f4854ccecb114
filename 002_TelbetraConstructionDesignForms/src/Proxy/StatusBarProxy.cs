/*
 * Groups the status bar's button and label collections. Each is created with the proxy and exposed
 * through a getter only, so callers fill them but can't swap them out.
 */
namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class StatusBarProxy
    {

        #region Properties

        public StatusBarButtonCollectionProxy Buttons
        {
            get { return m_Buttons; }
        }

        public StatusBarLabelCollectionProxy Labels
        {
            get { return m_Labels; }
        }

        #endregion


        #region Fields
        StatusBarButtonCollectionProxy m_Buttons = new StatusBarButtonCollectionProxy();
        StatusBarLabelCollectionProxy m_Labels = new StatusBarLabelCollectionProxy();
        #endregion

    }

}
