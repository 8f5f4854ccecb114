using System.Xml.Schema;

namespace Telbetra.STS.Client.Xml
{
    /// <summary>
    /// クライアント構成のXMLスキーマに関する情報を表します。
    /// </summary>
    public static class XmlSchemaConfigurationInfo
    {
        /// <summary>
        /// 名前空間。
        /// </summary>
        public const string Namespace = "http://schemas.vendor.example/STS/2015.04/configuration/client";

        /// <summary>
        /// ファイル名。
        /// </summary>
        public const string FileName = "Telbetra.STS.Configuration.Client.xsd";

        /// <summary>
        /// XML Schema (XSD) の位置。
        /// </summary>
        public const string SchemaLocation = Namespace + " " + FileName;
    }
}
