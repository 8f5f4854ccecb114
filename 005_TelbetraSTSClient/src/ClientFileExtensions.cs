/*
 * Returns fixed file-name extensions, each with its leading dot, for certificate, signature, info
 * and hash files, so callers can append them directly.
 */
namespace Telbetra.STS.Client
{
  static class ClientFileExtensions
  {
    public static string GetCertificateExtension()
    {
      return ".cer";
    }

    public static string GetSignatureExtension()
    {
      return ".sig";
    }

    public static string GetInfoExtension()
    {
      return ".xml";
    }

    public static string GetHashExtension()
    {
      return ".sha1";
    }
  }
}
