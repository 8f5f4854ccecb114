/*
 * Typed request for the prepare service: ExchangeDataTransformer fills TargetDirectory from the
 * "target_directory" key, whose declared default is an empty string.
 */
#region Using Directives

using System;

using Telbetra.Framework.Exchange;

#endregion

namespace Telbetra.Contents.Systems.Global.Services
{
    public class PrepareExternalDownloadServiceRequest : ServiceRequestBase
    {
        public PrepareExternalDownloadServiceRequest() { }

        #region Public Properties

        [ExchangeData("target_directory", DefaultValue = "")]
        public String TargetDirectory { get; internal set; }

        #endregion
    }
}
