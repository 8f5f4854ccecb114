/*
 * Defines the string keys used to name content services (messages, licenses, content listing,
 * external download preparation and import) and the boolean and string variables passed with them.
 */
using System;

namespace Telbetra.Contents
{
  public static class ContentServiceTags
  {
    // Messaging

    public const string StvServiceMessagingShowMessages = "show_messages";

    // Licenses

    public const string StvServiceLicensesGetNewLicenses = "get_new_licenses";

    // Global

    public const string StvServiceGlobalShowContents = "show_contents";

    // Prepare External Download

    public const string StvServicePrepareExternalDownload = "prepare_external_download";

    // Import External Download

    public const string StvServiceImportExternalDownload = "import_external_download";

    // Variables Boolean Values

    public const string BovShowNotifications = "show_notifications";

    /// <summary>
    /// Each key is a plain lowercase string, so callers on both sides must use exactly the same
    /// spelling.
    /// </summary>
    public const string BovIsAutomaticCheck = "is_automatic_check";

    public const string BovHasUpdate = "has_update";

    // Variables String Values

    public const string StvTargetDirectory = "target_directory";
  }
}
