/*
 * Exchange data record named "service_data" returned by the show-contents service, carrying two
 * nullable flags, call_return and return, that both default to true.
 */
using Telbetra.Framework.Exchange;

namespace Telbetra.Contents.Systems.Global.Services
{
  public class ShowContentsServiceResult : ExchangeData
  {
    public ShowContentsServiceResult()
      : base(null, "service_data")
    {
    }

    public ShowContentsServiceResult
    (
      bool? callReturn,
      bool? @return
    )
      : base(null, "service_data")
    {
      CallReturn = callReturn;
      Return = @return;
    }

    /// <summary>
    /// The setters are internal, so code outside this assembly sets the values only through the
    /// constructor.
    /// </summary>
    [ExchangeData("call_return", DefaultValue = true)]
    public bool? CallReturn { get; internal set; }

    [ExchangeData("return", DefaultValue = true)]
    public bool? Return { get; internal set; }
  }
}
