/*
 * Fixes the generic status bar item collection to button proxies and adds nothing to it.
 */
namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class StatusBarButtonCollectionProxy : StatusBarItemCollectionProxy<StatusBarButtonProxy>
    {
    }

}
