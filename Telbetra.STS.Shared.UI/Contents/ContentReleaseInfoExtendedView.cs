namespace Telbetra.STS.Shared.UI.Contents
{
    /// <summary>
    /// Shows the details of one released content.
    /// </summary>
    public class ContentReleaseInfoExtendedView : ContentDetailsInfoExtendedView
    {
    }
}
