using System;
using System.Collections.Generic;
using System.IO;

namespace Telbetra.Framework.ApplicationServices
{
    /// <summary>
    /// The data connections of the mandators.
    /// </summary>
    public interface IDataSettings
    {
        /// <summary>
        /// The connection <paramref name="key"/> (e.g. "K2D") of the mandator.
        /// </summary>
        DataConnection GetConnection(string key, string mandator);

        /// <summary>
        /// The mandators.
        /// </summary>
        IEnumerable<MandatorInfo> GetMandators();
    }

    /// <summary>
    /// A data connection: the mandator's data folder and the master data folder.
    /// </summary>
    public class DataConnection
    {
        /// <summary>
        /// A connection of the two folders.
        /// </summary>
        public DataConnection(DataLocation dataPath, DataLocation baseDataPath)
        {
            DataPath = dataPath;
            BaseDataPath = baseDataPath;
        }

        /// <summary>The mandator's data folder.</summary>
        public DataLocation DataPath { get; private set; }

        /// <summary>The master data folder.</summary>
        public DataLocation BaseDataPath { get; private set; }
    }

    /// <summary>
    /// A configured folder; environment variables (%NAME%) are expanded when it is resolved.
    /// </summary>
    public class DataLocation
    {
        private readonly string m_Path;

        /// <summary>
        /// A folder as configured.
        /// </summary>
        public DataLocation(string path)
        {
            m_Path = path;
        }

        /// <summary>
        /// The folder with the environment variables expanded.
        /// </summary>
        public string Resolve()
        {
            return System.Environment.ExpandEnvironmentVariables(m_Path);
        }
    }

    /// <summary>
    /// A mandator.
    /// </summary>
    public class MandatorInfo
    {
        /// <summary>
        /// A mandator of the given name.
        /// </summary>
        public MandatorInfo(string name, bool isDefault)
        {
            Name = name;
            IsDefault = isDefault;
        }

        /// <summary>The name.</summary>
        public string Name { get; private set; }

        /// <summary>True for the mandator used when none is named.</summary>
        public bool IsDefault { get; private set; }
    }

    /// <summary>
    /// The data settings of a single-mandator installation: every connection has the data folder
    /// &lt;Data&gt;\&lt;mandator&gt;\ and the master data folder &lt;Data&gt;; the start mandator is the default one.
    /// </summary>
    public class DataSettings : IDataSettings
    {
        /// <inheritdoc/>
        public DataConnection GetConnection(string key, string mandator)
        {
            string data = Paths.GetDirectory(ApplicationDirectory.Data);
            // Like the program's folders (Paths), the mandator's data folder is made when it is missing.
            string mandatorData = Directory.CreateDirectory(Path.Combine(data, mandator)).FullName + Path.DirectorySeparatorChar;
            return new DataConnection(new DataLocation(mandatorData), new DataLocation(data));
        }

        /// <inheritdoc/>
        public IEnumerable<MandatorInfo> GetMandators()
        {
            return new[] { new MandatorInfo(StartInfo.Instance.Mandator, true) };
        }
    }
}
