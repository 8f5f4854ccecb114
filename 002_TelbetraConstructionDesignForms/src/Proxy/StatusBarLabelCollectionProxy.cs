/*
 * Fixes the generic status bar item collection to label proxies and adds nothing to it.
 */
namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class StatusBarLabelCollectionProxy : StatusBarItemCollectionProxy<StatusBarLabelProxy>
    {
    }

}
