/*
 * Result the import service sends back as exchange data named "service_data". The one-argument
 * constructor, which the import service uses, sets only HasUpdate and leaves CallReturn and Return
 * null; the three-argument one sets all three. HasUpdate is true only when at least one update was
 * found.
 */
#region Using Directives

using System;

using Telbetra.Framework.Exchange;

#endregion

namespace Telbetra.Contents.Systems.Global.Services
{
    public class ImportExternalDownloadServiceResult : ExchangeData
    {
        public ImportExternalDownloadServiceResult(Boolean hasUpdate) :
            base(null, "service_data")
        {
            HasUpdate = hasUpdate;
        }

        public ImportExternalDownloadServiceResult(Boolean? callReturn, Boolean? @return, Boolean hasUpdate) :
            base(null, "service_data")
        {
            CallReturn = callReturn;
            Return = @return;
            HasUpdate = hasUpdate;
        }

        #region Public Properties

        [ExchangeData("call_return", DefaultValue = true)]
        public Boolean? CallReturn { get; internal set; }

        [ExchangeData("return", DefaultValue = true)]
        public Boolean? Return { get; internal set; }

        [ExchangeData("has_update", DefaultValue = false)]
        public Boolean HasUpdate { get; internal set; }

        #endregion
    }
}
