using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Text;
using Telbetra.STS.Shared.UI;
using Telbetra.STS.Shared.UI.SchemaEndpoint;
using Telbetra.Framework;
using STSShared = Telbetra.STS.Shared;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client.UI.SchemaEndpoint
{
    /// <summary>
    /// Read-only property grid entry for the schema server address, shown under the translated
    /// schema category.
    /// </summary>
    public class SchemaEndpointServerUriDescriptor : BasePropertyDescriptor
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="SchemaEndpointServerUriDescriptor"/> class.
        /// </summary>
        /// <param name="property"><see cref="PropertyInfo"/> related to the property descriptor.</param>
        /// <param name="typeDescriptor">A <see cref="BaseTypeDescriptor"/> which the property descriptor is based</param>
        public SchemaEndpointServerUriDescriptor(PropertyInfo property, BaseTypeDescriptor typeDescriptor)
                    : base(property, typeDescriptor, SingletonBase<Translator>.Instance.GetText("sts.shared.properties.schema.category"))
        {
        }

        #endregion Constructors

        /// <summary>
        /// The URI is shown as text, so a plain string converter is used instead of a URI-specific
        /// one.
        /// </summary>
        private StringConverter m_TypeConverter = new StringConverter();

        /// <summary>
        /// Gets a <see cref="TypeConverter"/> that is used to convert the <see cref="T:System.Type"/> of this member.
        /// </summary>
        /// <returns>
        /// A <see cref="TypeConverter"/> that is used to convert the <see cref="T:System.Type"/> of this member.
        /// </returns>
        public override TypeConverter Converter
        {
            get { return m_TypeConverter; }
        }

        /// <summary>
        /// Gets the name that can be displayed in a window, such as a Properties window.
        /// </summary>
        /// <returns>
        /// Tthe name to display for the member.
        /// </returns>
        public override string DisplayName
        {
            get
            {
                // The translator is not checked for an instance here, so these texts require one
                // to exist.
                return SingletonBase<Translator>.Instance.GetText("sts.client.properties.schema.server.uri.display_name");
            }
        }

        /// <summary>
        /// Gets the description of the member.
        /// </summary>
        /// <returns>
        /// The description of the member.
        /// </returns>
        public override string Description
        {
            get
            {
                return SingletonBase<Translator>.Instance.GetText("sts.client.properties.schema.server.uri.description");
            }
        }

        /// <summary>
        /// Gets a value indicating whether this member should be set only at design time.
        /// </summary>
        /// <returns>
        /// true if this member should be set only at design time; otherwise, false.
        /// </returns>
        public override bool IsReadOnly
        {
            // Always read-only; the grid never offers editing of the server address.
            get { return true; }
        }

        public override string ToString(object component)
        {
            // Get value and convert it to string
            object value = Converter.ConvertTo(GetValue(component), typeof(String)).ToString();

            // Create representation
            StringBuilder representation = new StringBuilder();
            representation.Append(Name);
            representation.Append("=");
            representation.Append(value.ToString());

            return representation.ToString();
        }
    }
}
