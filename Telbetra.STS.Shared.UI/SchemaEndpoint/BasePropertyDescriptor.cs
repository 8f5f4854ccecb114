/*
 * Property grid descriptors built on reflection: each one reads and writes one PropertyInfo on the
 * component it is given. BaseTypeDescriptor.GetProperties creates them through Activator with a
 * (PropertyInfo, BaseTypeDescriptor) argument pair. The schema subclasses take exactly that pair,
 * fix a display name and put themselves in a category whose text comes from the Translator
 * singleton.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using Telbetra.Framework;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Shared.UI.SchemaEndpoint
{
    /// <summary>
    /// Read-only property grid entry for one property of a <see cref="BaseTypeDescriptor"/>.
    /// </summary>
    public class BasePropertyDescriptor : PropertyDescriptor
    {
        private PropertyInfo m_Property;
        private BaseTypeDescriptor m_TypeDescriptor;
        private string m_Category;

        /// <summary>
        /// The descriptor's Name is the property's own name, and no extra attributes are passed to
        /// the base.
        /// </summary>
        public BasePropertyDescriptor(PropertyInfo property, BaseTypeDescriptor typeDescriptor, string category)
            : base(property.Name, null)
        {
            m_Property = property;
            m_TypeDescriptor = typeDescriptor;
            m_Category = category;
        }

        public override string Category
        {
            get { return m_Category; }
        }

        public override Type ComponentType
        {
            // This is the runtime type of the describing object, so a derived descriptor class is
            // reported rather than the base class.
            get { return m_TypeDescriptor.GetType(); }
        }

        public override bool IsReadOnly
        {
            // Editability follows the property: it is read-only exactly when it has no setter.
            get { return !m_Property.CanWrite; }
        }

        public override Type PropertyType
        {
            get { return m_Property.PropertyType; }
        }

        public override bool CanResetValue(object component)
        {
            // Reset is never offered, so ResetValue below is left empty.
            return false;
        }

        public override object GetValue(object component)
        {
            // The component is the object returned by GetPropertyOwner. The null index fits
            // non-indexed properties.
            return m_Property.GetValue(component, null);
        }

        public override void ResetValue(object component)
        {
        }

        public override void SetValue(object component, object value)
        {
            m_Property.SetValue(component, value, null);
        }

        public override bool ShouldSerializeValue(object component)
        {
            // No value is treated as changed from a default, so none is shown in bold or
            // serialized.
            return false;
        }

        /// <summary>
        /// Gives "name=value" for the property of the given component.
        /// </summary>
        public virtual string ToString(object component)
        {
            // The base Converter for PropertyType turns the value into text. For a property Name
            // holding "Door", this gives "Name=Door".
            return Name + "=" + Converter.ConvertToString(GetValue(component));
        }
    }

    /// <summary>
    /// A <see cref="BasePropertyDescriptor"/> in the translated schema category with a fixed display name.
    /// </summary>
    public abstract class SchemaPropertyDescriptor : BasePropertyDescriptor
    {
        private string m_DisplayName;

        /// <summary>
        /// Every construction looks up the category text through the Translator singleton. The
        /// first lookup creates that singleton.
        /// </summary>
        protected SchemaPropertyDescriptor(PropertyInfo property, BaseTypeDescriptor typeDescriptor, string displayName)
            : base(property, typeDescriptor, SingletonBase<Translator>.Instance.GetText("sts.shared.properties.schema.category"))
        {
            m_DisplayName = displayName;
        }

        /// <summary>
        /// The grid shows this fixed text, while Name stays the property name used in ToString.
        /// </summary>
        public override string DisplayName
        {
            get { return m_DisplayName; }
        }
    }

    /// <summary>
    /// These constructors match the two arguments that BaseTypeDescriptor passes through Activator.
    /// Another parameter list would make that creation fail.
    /// </summary>
    public class NameDescriptor : SchemaPropertyDescriptor
    {
        public NameDescriptor(PropertyInfo property, BaseTypeDescriptor typeDescriptor) : base(property, typeDescriptor, "Name") { }
    }

    public class IdDescriptor : SchemaPropertyDescriptor
    {
        public IdDescriptor(PropertyInfo property, BaseTypeDescriptor typeDescriptor) : base(property, typeDescriptor, "Id") { }
    }

    public class StorageLocationDescriptor : SchemaPropertyDescriptor
    {
        public StorageLocationDescriptor(PropertyInfo property, BaseTypeDescriptor typeDescriptor) : base(property, typeDescriptor, "Storage location") { }
    }

    public class AssemblyDescriptor : SchemaPropertyDescriptor
    {
        public AssemblyDescriptor(PropertyInfo property, BaseTypeDescriptor typeDescriptor) : base(property, typeDescriptor, "System endpoint") { }
    }
}
