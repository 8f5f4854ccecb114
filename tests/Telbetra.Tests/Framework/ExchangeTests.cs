/*
 * Converts an exchange item dictionary into a Request and back, with each property's ExchangeData
 * attribute supplying its item name and the value used when the item is absent or the property is
 * null.
 */
using Telbetra.Framework.Exchange;
using Xunit;

namespace Telbetra.Tests.Framework
{
    /// <summary>
    /// Service data maps to and from exchange items through the attributed properties.
    /// </summary>
    public class ExchangeTests
    {
        public class Request : ExchangeData
        {
            public Request()
                : base(null, "service_data")
            {
            }

            [ExchangeData("show_notifications", DefaultValue = true)]
            public bool? ShowNotifications { get; internal set; }

            [ExchangeData("target_directory", DefaultValue = "")]
            public string TargetDirectory { get; internal set; }
        }

        [Fact]
        public void ItemsFillThePropertiesAndMissingOnesTakeTheirDefault()
        {
            var transformer = new ExchangeDataTransformer();
            var data = new ExchangeItemDictionary("service_data");
            // Only show_notifications is supplied, so TargetDirectory can only get its value from
            // the attribute default, an empty string.
            data.Add(new ExchangeItemValue("show_notifications", "false"));

            // The item holds the text "false", which ends up as false in the nullable bool
            // property.
            Request request = transformer.Transform<Request>(data);
            Assert.False(request.ShowNotifications);
            Assert.Equal(string.Empty, request.TargetDirectory);

            // A null property is written back with its attribute default, so the item carries true
            // rather than nothing.
            request.ShowNotifications = null;
            ExchangeItemDictionary items = transformer.Transform(request);
            ExchangeItemValue show;
            Assert.Equal("service_data", items.Name);
            Assert.True(items.TryGetValue("show_notifications", out show));
            Assert.Equal(true, show.Value);
        }
    }
}
