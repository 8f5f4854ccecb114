/*
 * Result of the prepare service, sent as exchange data named "service_data". The parameterless
 * constructor that service uses leaves CallReturn and Return null, while the other sets both.
 */
#region Using Directives

using System;

using Telbetra.Framework.Exchange;

#endregion

namespace Telbetra.Contents.Systems.Global.Services
{
    public class PrepareExternalDownloadServiceResult : ExchangeData
    {
        public PrepareExternalDownloadServiceResult() :
            base(null, "service_data")
        { }

        public PrepareExternalDownloadServiceResult(Boolean? callReturn, Boolean? @return) :
            base(null, "service_data")
        {
            CallReturn = callReturn;
            Return = @return;
        }

        #region Public Properties

        [ExchangeData("call_return", DefaultValue = true)]
        public Boolean? CallReturn { get; internal set; }

        [ExchangeData("return", DefaultValue = true)]
        public Boolean? Return { get; internal set; }

        #endregion
    }
}
