/*
 * Result of the get_new_licenses service, exchanged under the keys call_return and return, each
 * declared with a default of true. The parameterless constructor leaves both values null, and only
 * the assembly can set them.
 */
using System.ComponentModel;

using Telbetra.Framework.Exchange;

namespace Telbetra.Contents.Systems.Licenses.Services
{
  public class GetNewLicensesServiceResult : ExchangeData
  {
    //--- Con-/Destructors ---

    public GetNewLicensesServiceResult()
      : base()
    {
    }

    public GetNewLicensesServiceResult(bool? callReturn, bool? @return)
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
