using System;

namespace Telbetra.Framework.ApplicationServices
{
    /// <summary>
    /// How the host started this program: language, mandator, user and process chain, from the environment
    /// variables TELBETRA_LANGUAGE, TELBETRA_MANDATOR, TELBETRA_USER, TELBETRA_USERID and TELBETRA_PROCESSCHAIN.
    /// </summary>
    public class StartInfo : SingletonBase<StartInfo>
    {
        private StartInfo()
        {
            Language = FromEnvironment("TELBETRA_LANGUAGE", "de");
            Mandator = FromEnvironment("TELBETRA_MANDATOR", "default");
            UserName = FromEnvironment("TELBETRA_USER", System.Environment.UserName);
            int userId;
            UserId = int.TryParse(FromEnvironment("TELBETRA_USERID", "1"), out userId) ? userId : 1;
            Guid processChain;
            ProcessChain = Guid.TryParse(FromEnvironment("TELBETRA_PROCESSCHAIN", string.Empty), out processChain) ? processChain : Guid.NewGuid();
        }

        /// <summary>The user interface language ("de", "en" ...).</summary>
        public string Language { get; private set; }

        /// <summary>The mandator whose data is used.</summary>
        public string Mandator { get; private set; }

        /// <summary>The user's name.</summary>
        public string UserName { get; private set; }

        /// <summary>The user's id.</summary>
        public int UserId { get; private set; }

        /// <summary>The id of the chain of processes the host started.</summary>
        public Guid ProcessChain { get; private set; }

        private static string FromEnvironment(string variable, string defaultValue)
        {
            string value = System.Environment.GetEnvironmentVariable(variable);
            return string.IsNullOrEmpty(value) ? defaultValue : value;
        }
    }
}
