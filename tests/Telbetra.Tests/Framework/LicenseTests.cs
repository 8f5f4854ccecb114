/*
 * Checks that a newly created licence grants nothing. Boolean and string lookups fail and
 * overwrite the caller's ref values with false and an empty string. Collection lookups are empty,
 * and the raw licence data reports no HasEControl.
 */
using System.Linq;
using Telbetra.Framework.Licensing;
using Xunit;

namespace Telbetra.Tests.Framework
{
    /// <summary>
    /// The licence stand-in refuses everything.
    /// </summary>
    public class LicenseTests
    {
        [Fact]
        public void TheLicenceRefuses()
        {
            License license = License.CreateNew();
            bool value = true;
            string text = "EMF";

            // value starts as true, so the assertion after this call shows that the call itself
            // reset it.
            Assert.False(license.TryGetBooleanValue(LicenseConfiguration.Technik2d.HasEControl, ref value));
            Assert.False(value);
            license.TryGetStringValue(LicenseConfiguration.Technik2d.CadDataPreparation, ref text);
            // text started as non-empty, so an empty result shows the call overwrote it.
            Assert.Equal(string.Empty, text);
            Assert.Empty(license.GetStringCollectionValue(LicenseConfiguration.Common.UserInterfaceLanguages));
            Assert.Equal(string.Empty, license.GetStringCollectionOption(LicenseConfiguration.Technik2d.FrontdoorPanelGenerator).GetConcatenatedValues());
            Assert.False(License.GetRaw().HasEControl);
        }
    }
}
