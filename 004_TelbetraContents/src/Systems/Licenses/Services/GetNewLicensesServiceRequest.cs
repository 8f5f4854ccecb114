/*
 * Typed request for the get_new_licenses service; it carries no fields of its own.
 */
namespace Telbetra.Contents.Systems.Licenses.Services
{
  public class GetNewLicensesServiceRequest : ServiceRequestBase
  {
    //--- Con-/Destructors ---

    public GetNewLicensesServiceRequest()
      : base()
    {
    }
  }
}
