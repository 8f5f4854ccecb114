// Stands in for the release database of the STS schema server: reads the released contents of each schema from a
// repository folder <root>/<schema guid>/<content id>/ (content files, <file>.sig, <content id>.cer, release.xml)
// written by make-fixtures.sh. The same folder is the FTP root, so the links are paths relative to it.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;
using Telbetra.STS.Shared.Sequences;

namespace Telbetra.STS.Server
{
    /// <summary>
    /// The released contents of the repository folder, read anew on every request.
    /// </summary>
    public class Repository
    {
        private readonly string m_Root;

        public Repository(string root)
        {
            m_Root = root;
        }

        /// <summary>
        /// Gets the folder name of a schema: its GUID without braces.
        /// </summary>
        private static string GetFolderName(SchemaId schemaId)
        {
            return new Guid(schemaId.ToString()).ToString("D");
        }

        /// <summary>
        /// Gets all releases of a schema; the Licenses schema has none (the server always refuses it).
        /// </summary>
        public ContentReleaseInfo[] GetReleases(SchemaId schemaId)
        {
            string schemaFolder = GetFolderName(schemaId);
            string directory = Path.Combine(m_Root, schemaFolder);
            if (schemaId == SchemaId.Licenses || !Directory.Exists(directory))
            {
                return new ContentReleaseInfo[0];
            }

            return Directory.GetDirectories(directory).Where(folder => File.Exists(Path.Combine(folder, "release.xml")))
                .Select(folder => ReadRelease(schemaId, schemaFolder, folder)).ToArray();
        }

        private static ContentReleaseInfo ReadRelease(SchemaId schemaId, string schemaFolder, string folder)
        {
            string id = Path.GetFileName(folder);
            string linkRoot = schemaFolder + "/" + id + "/";
            XElement release = XElement.Load(Path.Combine(folder, "release.xml"));
            LanguageId language = new LanguageId(int.Parse((string)release.Attribute("language")));
            ContentStatus status = new ContentStatus(SequenceElement.Parse((string)release.Attribute("kind"), (string)release.Attribute("status")), language);
            ContentTag[] tags = ((string)release.Attribute("tags")).Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(tag => new ContentTag(tag)).ToArray();

            List<ContentFile> files = new List<ContentFile>();
            foreach (string file in Directory.GetFiles(folder).OrderBy(file => file, StringComparer.Ordinal))
            {
                string name = Path.GetFileName(file);
                if (name == "release.xml" || name.EndsWith(".sig", StringComparison.Ordinal) || name.EndsWith(".cer", StringComparison.Ordinal))
                {
                    continue;
                }
                files.Add(new ContentFile(new ContentFileId(Path.GetFileNameWithoutExtension(name)), name,
                    new ContentFileLink(linkRoot + name), new ContentSize((ulong)new FileInfo(file).Length),
                    new ContentLink(linkRoot + name + ".sig"), new ContentSize((ulong)new FileInfo(file + ".sig").Length)));
            }

            string certificate = Path.Combine(folder, id + ".cer");
            return new ContentReleaseInfo(new ContentId(id), schemaId, status, ContentDateTime.Parse((string)release.Attribute("released")), tags, files,
                new ContentLink(linkRoot + id + ".cer"), new ContentSize((ulong)new FileInfo(certificate).Length));
        }

        /// <summary>
        /// Gets the releases a client may fetch: in a language it holds a status for, newer than that status, carrying
        /// the tag if one is given; newest first.
        /// </summary>
        public static ContentReleaseInfo[] GetReleasedContents(ContentReleaseInfo[] releases, ContentStatusDictionary statuses, ContentTag tag)
        {
            return releases
                .Where(release => statuses.ContainsKey(release.Status.LanguageId) && release.Status > statuses[release.Status.LanguageId])
                .Where(release => ContentTag.IsNullOrEmpty(tag) || release.HasTag(tag))
                .OrderByDescending(release => release.Status.Value)
                .ToArray();
        }
    }
}
