/*
 * Guards one content item across processes with a lock file named after the content id plus
 * ".lock", under the item's appendix root. EnterWriteLock opens the file exclusively and reads any
 * existing entry through ContentLock.TryParse. It refuses if another owner holds the lock, or if
 * the same owner holds a read lock; otherwise it writes a new write entry. ExitWriteLock or
 * Dispose deletes the file, and LockType records what this instance holds so that OnDispose can
 * pick the release method.
 */
using Telbetra.Framework;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using System;
using System.IO;
using System.Text;

namespace Telbetra.STS.Client.Contents.Locking
{
    /// <summary>
    /// コンテンツの読み取り・書き込みロックを表します。
    /// </summary>
    public class ContentReaderWriterLock : Disposable
    {
        /// <summary>
        /// <see cref="ContentReaderWriterLock"/> 型のインスタンスを初期化します。
        /// </summary>
        public ContentReaderWriterLock(SchemaId schemaId, ContentId contentId)
        {
            SchemaId = schemaId;
            ContentId = contentId;
            // Lazy, so the endpoint and appendix are looked up on the first FileName access rather
            // than in the constructor. The lambda reads SchemaId and ContentId at that time.
            m_FileName = new Lazy<string>(() =>
            {
                var endpoint = ClientSchemaHost.Instance.GetEndpoint(SchemaId);
                var appendix = endpoint.GetAppendix(ContentId);
                return appendix.CombineWithRoot(ContentId.ToString() + ".lock");
            });
        }

        SchemaId m_SchemaId = Id<SchemaId>.Empty;
        /// <summary>
        /// モデルコンテンツを含んでいるスキーマのIDを取得します。
        /// </summary>
        /// <exception cref="System.ArgumentNullException"><paramref name="value"/> が null です。</exception>
        public SchemaId SchemaId
        {
            get { return m_SchemaId; }
            private set
            {
                if (value == null) { throw new ArgumentNullException("value"); }
                m_SchemaId = value;
            }
        }

        ContentId m_ContentId = Id<ContentId>.Empty;
        /// <summary>
        /// コンテンツのIDを取得します。
        /// </summary>
        /// <exception cref="System.ArgumentNullException"><paramref name="value"/> が null です。</exception>
        public ContentId ContentId
        {
            get { return m_ContentId; }
            private set
            {
                if (value == null) { throw new ArgumentNullException("value"); }
                m_ContentId = value;
            }
        }

        Lazy<string> m_FileName;
        /// <summary>
        /// ファイル名を取得します。
        /// </summary>
        public string FileName { get { return m_FileName.Value; } }

        ContentLockType m_LockType;
        /// <summary>
        /// ロックのタイプを取得します。
        /// </summary>
        public ContentLockType LockType
        {
            get { return m_LockType; }
            private set { m_LockType = value; }
        }

        /// <summary>
        /// 書き込みロックを取得します。
        /// </summary>
        public void EnterWriteLock()
        {
            try
            {
                // FileShare.None keeps other openers out while the entry is checked and written. A
                // concurrent open fails with an IOException, which the outer catch wraps as "Can't
                // enter write lock."
                using (var stream = new FileStream(FileName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None))
                {
                    var lockEntry = new ContentLock(SchemaId, ContentId, ContentLockType.Write);

                    // leaveOpen is true, so disposing the reader keeps the stream open for the
                    // writer below.
                    using (var reader = new StreamReader(stream, Encoding.Default, true, 512, true))
                    {
                        var content = reader.ReadLine();
                        ContentLock value = null;
                        //when there is a lock on it
                        if (ContentLock.TryParse(content, out value))
                        {
                            // Ownership means the five owner fields match, ignoring case. The
                            // timestamp is not compared. An empty or unparsable first line counts
                            // as no lock.
                            if (value.MachineName.Equals(lockEntry.MachineName, StringComparison.OrdinalIgnoreCase) &&
                                value.OperatingSystemUserName.Equals(lockEntry.OperatingSystemUserName, StringComparison.OrdinalIgnoreCase) &&
                                value.OperatingSystemUserDomainName.Equals(lockEntry.OperatingSystemUserDomainName, StringComparison.OrdinalIgnoreCase) &&
                                value.StartInfoUserName.Equals(lockEntry.StartInfoUserName, StringComparison.OrdinalIgnoreCase) &&
                                value.StartInfoMandator.Equals(lockEntry.StartInfoMandator, StringComparison.OrdinalIgnoreCase))
                            {
                                // The same owner holding a write lock falls through and writes a
                                // fresh entry, so re-entering a write lock is allowed.
                                if (value.LockType == ContentLockType.Read)
                                {
                                    throw new ContentLockException("Read lock cannot be upgraded to write lock. Lock: " + value.ToString());
                                }
                            }
                            else
                            {
                                throw new ContentLockException("Content is already locked: " + value.ToString());
                            }
                        }
                    }

                    using (var writer = new StreamWriter(stream))
                    {
                        writer.WriteLine(lockEntry.ToString());
                    }

                    // Set only after the entry is written, so a failed attempt leaves LockType as
                    // it was.
                    LockType = lockEntry.LockType;
                }
            }
            catch (ContentLockException) { throw; }
            catch (Exception ex)
            {
                // ContentLockException passes through unchanged above. Every other failure, from
                // I/O or from ContentLock, is wrapped here with the original as the inner
                // exception.
                throw new ContentLockException("Can't enter write lock.", ex);
            }
        }

        /// <summary>
        /// 読み込みロックを解放します。
        /// </summary>
        public void ExitReadLock()
        {
            // Deletes the file without reading it and ignores any failure. LockType is not reset
            // here.
            try { File.Delete(FileName); }
            catch { }
        }

        /// <summary>
        /// 書き込みロックを解放します。
        /// </summary>
        public void ExitWriteLock()
        {
            try { File.Delete(FileName); }
            catch { }
            // Reset even if the delete failed, so a later Dispose does not try to delete again.
            LockType = ContentLockType.None;
        }

        /// <summary>
        /// ロックが保持しているリソース群を解放します。
        /// </summary>
        /// <param name="disposing"><see cref="Dispose()"/>から呼び出された場合はtrue</param>
        protected override void OnDispose(bool disposing)
        {
            // Dispose releases only what this instance recorded. With None, nothing is deleted.
            if (LockType == ContentLockType.Read) { ExitReadLock(); }
            else if (LockType == ContentLockType.Write) { ExitWriteLock(); }
        }
    }
}
