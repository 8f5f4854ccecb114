using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;

using Telbetra.Framework;
using Telbetra.Framework.ApplicationServices;
using Telbetra.STS.Client.Settings;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client
{
    /// <summary>
    /// Holds one live schema endpoint per schema of the client configuration, each connected to
    /// its system endpoint and that endpoint's services.
    /// </summary>
    public class ClientSchemaHost : SingletonBase<ClientSchemaHost>
    {
        /// <summary>
        /// Name of the client configuration file, looked for in the data folder, then beside the program.
        /// </summary>
        public const string ConfigurationFileName = "Telbetra.STS.Configuration.Client.xml";

        private readonly List<IClientSchemaEndpoint> m_Endpoints = new List<IClientSchemaEndpoint>();

        /// <summary>
        /// Reads the client configuration from the data folder or, when it is not there, from the
        /// program folder.
        /// </summary>
        protected ClientSchemaHost()
            : this(GetConfigurationFileName())
        {
        }

        /// <summary>
        /// Reads the given client configuration file.
        /// </summary>
        protected ClientSchemaHost(string configurationFileName)
        {
            var settings = ClientSettings.Load(configurationFileName);
            var baseDirectory = Path.GetDirectoryName(Path.GetFullPath(configurationFileName));

            foreach (var schema in settings.Schemas)
            {
                var schemaId = new SchemaId(schema.Id);

                SchemaServer schemaServer = null;
                if (schema.SchemaServer != null && schema.SchemaServer.Uri.Length > 0)
                {
                    schemaServer = new SchemaServer(new Uri(schema.SchemaServer.Uri));
                }

                ContentServer contentServer = null;
                if (schema.ContentServer != null)
                {
                    var server = settings.ContentServers.FirstOrDefault(item => string.Equals(item.Id, schema.ContentServer.Id, StringComparison.OrdinalIgnoreCase));
                    if (server == null)
                    {
                        throw new InvalidOperationException(string.Format(CultureInfo.InvariantCulture, "Content server '{0}' of schema '{1}' is not configured.", schema.ContentServer.Id, schema.Name));
                    }
                    contentServer = new ContentServer(new Uri(server.Uri), server.UserName, server.Password);
                }

                var storageLocation = Path.Combine(baseDirectory, schema.StorageLocation);
                var endpoint = new ClientSchemaEndpoint(schemaId, schema.Name, storageLocation, schemaServer, contentServer, settings.Transfer);
                endpoint.SystemEndpoint = CreateSystemEndpoint(schema.SystemEndpoint, schemaId, endpoint);
                m_Endpoints.Add(endpoint);
            }
        }

        /// <summary>
        /// Gets the endpoint of a schema.
        /// </summary>
        public IClientSchemaEndpoint GetEndpoint(SchemaId id)
        {
            var endpoint = m_Endpoints.FirstOrDefault(item => item.Id == id);
            if (endpoint == null)
            {
                throw new ArgumentException(string.Format(CultureInfo.InvariantCulture, "Schema '{0}' is not configured.", id), "id");
            }

            return endpoint;
        }

        /// <summary>
        /// Gets the endpoints in the order of the configuration.
        /// </summary>
        public IClientSchemaEndpoint[] GetAvailableEndpoints()
        {
            return m_Endpoints.ToArray();
        }

        /// <summary>
        /// Loads the system endpoint type from its assembly and creates it with the services of that
        /// assembly that are marked with the schema id.
        /// </summary>
        private static IClientSystemEndpoint CreateSystemEndpoint(SystemEndpointSettings settings, SchemaId schemaId, IClientSchemaEndpoint endpoint)
        {
            var assembly = Assembly.Load(settings.Assembly);
            var type = assembly.GetType(settings.Type, true);

            var services = new List<SystemEndpointService>();
            foreach (var serviceType in assembly.GetTypes())
            {
                if (serviceType.IsAbstract || !typeof(SystemEndpointService).IsAssignableFrom(serviceType))
                {
                    continue;
                }

                var attribute = (SystemEndpointServiceAttribute)Attribute.GetCustomAttribute(serviceType, typeof(SystemEndpointServiceAttribute));
                if (attribute != null && schemaId == new SchemaId(attribute.SchemaId))
                {
                    services.Add((SystemEndpointService)Activator.CreateInstance(serviceType));
                }
            }

            return (IClientSystemEndpoint)Activator.CreateInstance(type, endpoint, services);
        }

        private static string GetConfigurationFileName()
        {
            var fileName = Path.Combine(Paths.GetDirectory(ApplicationDirectory.Data), ConfigurationFileName);
            if (!File.Exists(fileName))
            {
                fileName = Path.Combine(Path.GetDirectoryName(typeof(ClientSchemaHost).Assembly.Location), ConfigurationFileName);
            }

            return fileName;
        }
    }
}
