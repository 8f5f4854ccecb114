// Stand-in: Telbetra.Framework.Interop.Resource reads the version resources of native DLLs through the Windows
// resource API, which does not exist here. Every file reads as having no version resource (no property table).
using System;
using System.Collections.Generic;

namespace Telbetra.Framework.Interop.Resource
{
    /// <summary>
    /// What a <see cref="ModuleName"/> leaves out of the file name.
    /// </summary>
    [Flags]
    public enum ModuleNameFlags
    {
        /// <summary>Nothing.</summary>
        None = 0,
        /// <summary>The architecture suffix (32/64).</summary>
        IgnoreArchitecture = 1,
        /// <summary>The debug/unicode decorator suffix.</summary>
        IgnoreDecorator = 2,
        /// <summary>The file extension.</summary>
        IgnoreExtension = 4
    }

    /// <summary>
    /// The file name of a native module of the program.
    /// </summary>
    public class ModuleName
    {
        private readonly string m_Name;
        private readonly ModuleNameFlags m_Flags;

        /// <summary>
        /// The module of the base name <paramref name="name"/>.
        /// </summary>
        public ModuleName(string name, ModuleNameFlags flags)
        {
            m_Name = name;
            m_Flags = flags;
        }

        /// <summary>
        /// The full path of the module beside the program (a ".dll" is added when the name is given without one, IgnoreExtension).
        /// </summary>
        public string FullName
        {
            get
            {
                string name = (m_Flags & ModuleNameFlags.IgnoreExtension) != 0 ? m_Name + ".dll" : m_Name;
                return System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name);
            }
        }
    }

    /// <summary>
    /// A native file whose version resource is read.
    /// </summary>
    public class File
    {
        private readonly string m_Path;

        /// <summary>
        /// The file at <paramref name="path"/>.
        /// </summary>
        public File(string path)
        {
            m_Path = path;
        }

        /// <summary>
        /// The version resource of the language <paramref name="lcid"/>: here always without property tables.
        /// </summary>
        public FileResourceInfo GetInfo(short lcid)
        {
            return new FileResourceInfo();
        }
    }

    /// <summary>
    /// The version resource of a file.
    /// </summary>
    public class FileResourceInfo
    {
        private readonly List<PropertyTable> m_Properties = new List<PropertyTable>();

        /// <summary>The string tables of the resource.</summary>
        public IList<PropertyTable> Properties
        {
            get { return m_Properties; }
        }
    }

    /// <summary>
    /// A string table of a version resource.
    /// </summary>
    public class PropertyTable
    {
        private readonly Dictionary<string, string> m_Entries = new Dictionary<string, string>();

        /// <summary>The entries by name.</summary>
        public IDictionary<string, string> Entries
        {
            get { return m_Entries; }
        }
    }
}
