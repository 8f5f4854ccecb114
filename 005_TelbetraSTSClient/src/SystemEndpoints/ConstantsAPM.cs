/*
 * Holds string constants only: the service names passed in requests and schema ids in the braced
 * form that SystemEndpointServiceAttribute takes.
 */
namespace Telbetra.STS.Client.Services
{
	/// <summary>
	/// Service names and schema ids the notification server routes by.
	/// </summary>
	public static class ConstantsAPM
	{
		public const string SVCNAME_MESSAGING_SHOW_MESSAGES = "show_messages";
		public const string SVCNAME_GLOBAL_SHOW_CONTENTS = "show_contents";
		public const string SVCNAME_LICENSES_GET_NEW_LICENSES = "get_new_licenses";

		/// <summary>
		/// Because these are const strings, they are valid attribute arguments, unlike SchemaId
		/// values.
		/// </summary>
		public static class SchemaIdString
		{
			public const string Messaging = "{04A9C15A-5275-488d-8796-23321EA62A5F}";
			public const string Global = "{00000000-0000-0000-0000-000000000000}";
			public const string Licenses = "{830E39C3-CF3E-41e8-B50E-3BF945798471}";
		}
	}
}
