using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;

namespace Telbetra.STS.Shared.UI.SchemaEndpoint
{
    /// <summary>
    /// Describes an object for a property grid by the properties of the derived class that carry a
    /// <see cref="PropertyDescriptorAttribute"/>.
    /// </summary>
    public class BaseTypeDescriptor : CustomTypeDescriptor
    {
        /// <summary>
        /// Gets or sets the name of the described object.
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// Creates one descriptor per attributed property, of the type the attribute names.
        /// </summary>
        public override PropertyDescriptorCollection GetProperties()
        {
            List<PropertyDescriptor> descriptors = new List<PropertyDescriptor>();
            foreach (PropertyInfo property in GetType().GetProperties())
            {
                PropertyDescriptorAttribute attribute = (PropertyDescriptorAttribute)Attribute.GetCustomAttribute(property, typeof(PropertyDescriptorAttribute));
                if (attribute != null)
                {
                    descriptors.Add((PropertyDescriptor)Activator.CreateInstance(attribute.DescriptorType, property, this));
                }
            }
            return new PropertyDescriptorCollection(descriptors.ToArray());
        }

        public override PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            return GetProperties();
        }

        public override object GetPropertyOwner(PropertyDescriptor pd)
        {
            return this;
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>
    /// Names the <see cref="BasePropertyDescriptor"/> type that describes a property of a <see cref="BaseTypeDescriptor"/>.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class PropertyDescriptorAttribute : Attribute
    {
        public PropertyDescriptorAttribute(Type descriptorType)
        {
            DescriptorType = descriptorType;
        }

        public Type DescriptorType { get; private set; }
    }
}
