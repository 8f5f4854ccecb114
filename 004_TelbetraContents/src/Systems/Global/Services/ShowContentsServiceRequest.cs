/*
 * Typed request for the show-contents service. ShowNotifications ("show_notifications", default
 * true) decides whether the service shows a wait indicator, error boxes and the no-update message.
 */
#region Using Directives

using System;

using Telbetra.Framework.Exchange;

#endregion

namespace Telbetra.Contents.Systems.Global.Services
{
    public class ShowContentsServiceRequest : ServiceRequestBase
    {
        public ShowContentsServiceRequest() { }

        #region Public Properties

        [ExchangeData("show_notifications", DefaultValue = true)]
        public Boolean? ShowNotifications { get; internal set; }

        [ExchangeData("is_automatic_check", DefaultValue = true)]
        public Boolean? IsAutomaticCheck { get; internal set; }

        #endregion
    }
}
