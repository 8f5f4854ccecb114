namespace Telbetra.Framework.IO
{
    /// <summary>
    /// Names of the gateway services' data contracts.
    /// </summary>
    public static class GatewayServices
    {
        /// <summary>The data contract namespace of the gateway types.</summary>
        public const string Namespace = "urn:telbetra:gateways:types";
    }
}
