using System;
using System.Collections.Generic;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;

namespace Telbetra.STS.Client.Contents {
	/// <summary>
	/// Extension methods for client contents.
	/// </summary>
	public static class ExtensionMethods {
		/// <summary>
		/// Copies the local contents information.
		/// </summary>
		/// <param name="instances">Client Contents.</param>
		/// <returns>Array of content local information.</returns>
		public static ContentLocalInfo[] GetInfos(this ContentLocal[] instances) {
			if (instances == null) {
				throw new ArgumentNullException(nameof(instances));
			}

			List<ContentLocalInfo> infos = new List<ContentLocalInfo>();
			Array.ForEach(instances, target => {
				if (target == null) {
					throw new ArgumentNullException(nameof(target));
				}

				infos.Add(target.Info);
			});

			return infos.ToArray();
		}

		/// <summary>
		/// Gets the identeifiers.
		/// </summary>
		/// <param name="contentLocals">The content locals.</param>
		/// <returns></returns>
		public static ContentId[] GetIds(this ContentLocal[] contentLocals) {
			if (contentLocals == null) {
				throw new ArgumentNullException(nameof(contentLocals));
			}

			List<ContentId> ids = new List<ContentId>(contentLocals.Length);
			foreach (ContentLocal contentLocal in contentLocals) {
				ids.Add(contentLocal.Info.ContentId);
			}

			return ids.ToArray();
		}

		/// <summary>
		/// Gets the identeifiers.
		/// </summary>
		/// <param name="contentLocals">The content locals.</param>
		/// <returns></returns>
		public static ContentId[] GetIds(this List<ContentLocal> contentLocals) {
			if (contentLocals == null) {
				throw new ArgumentNullException(nameof(contentLocals));
			}

			List<ContentId> ids = new List<ContentId>(contentLocals.Count);
			foreach (ContentLocal contentLocal in contentLocals) {
				ids.Add(contentLocal.Info.ContentId);
			}

			return ids.ToArray();
		}
	}
}
