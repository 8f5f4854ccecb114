/*
 * Request data for the show-messages service, carrying two nullable flags exchanged as
 * show_notifications and is_automatic_check, both defaulting to true.
 */
using Telbetra.Framework.Exchange;

namespace Telbetra.Contents.Systems.Messaging.Services
{
  public class ShowMessagesServiceRequest : ServiceRequestBase
  {
    public ShowMessagesServiceRequest()
    {
    }

    [ExchangeData("show_notifications", DefaultValue = true)]
    public bool? ShowNotifications { get; internal set; }

    [ExchangeData("is_automatic_check", DefaultValue = true)]
    public bool? IsAutomaticCheck { get; internal set; }
  }
}
