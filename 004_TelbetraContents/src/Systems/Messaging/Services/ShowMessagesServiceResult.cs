/*
 * Result of the show_messages service, with nullable call_return and return values that are each
 * declared with a default of true. The parameterless constructor leaves both null, and only the
 * assembly can set them.
 */
using Telbetra.Framework.Exchange;

namespace Telbetra.Contents.Systems.Messaging.Services
{
  public class ShowMessagesServiceResult : ExchangeData
  {
    //--- Con-/Destructors ---

    public ShowMessagesServiceResult()
      : base()
    {
    }

    public ShowMessagesServiceResult(bool? callReturn, bool? @return)
      : base()
    {
      this.CallReturn = callReturn;
      this.Return = @return;
    }

    //--- Properties ---

    [ExchangeData("call_return", DefaultValue = true)]
    public bool? CallReturn
    {
      get;
      internal set;
    }

    [ExchangeData("return", DefaultValue = true)]
    public bool? Return
    {
      get;
      internal set;
    }
  }
}
