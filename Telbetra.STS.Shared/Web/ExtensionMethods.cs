/*
 * Converts the array results of the web service into domain arrays in one call, element by element
 * through GetDataObject. A null array gives an empty array, while a null element inside the array
 * throws.
 */
using System;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Web.Contracts;

namespace Telbetra.STS.Shared.Web
{
    /// <summary>
    /// Unwraps arrays of web contracts (a missing array gives an empty one).
    /// </summary>
    public static class ExtensionMethods
    {
        public static ContentReleaseInfo[] GetDataObjects(this ContentReleaseInfoContract[] contracts)
        {
            return Array.ConvertAll(contracts ?? new ContentReleaseInfoContract[0], contract => contract.GetDataObject());
        }

        public static LanguageId[] GetDataObjects(this LanguageIdContract[] contracts)
        {
            return Array.ConvertAll(contracts ?? new LanguageIdContract[0], contract => contract.GetDataObject());
        }
    }
}
