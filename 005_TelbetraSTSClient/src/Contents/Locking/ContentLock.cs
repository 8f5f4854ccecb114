/*
 * Represents one entry of a content lock file as nine values and converts it to and from a single
 * pipe-separated line. ToString writes the line; Parse reads it back and throws on bad input,
 * while TryParse returns false instead. The three-argument constructor fills the owner fields from
 * the running process's environment and StartInfo, so a caller can build an entry for the current
 * user and compare it field by field with one read from a file. Every setter is private and
 * rejects null, and LockType also rejects None, so a constructed instance always holds Read or
 * Write and non-null strings.
 */
using Telbetra.Framework.ApplicationServices;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using System;
using System.Globalization;
using System.Text;

namespace Telbetra.STS.Client.Contents.Locking
{
    /// <summary>
    /// モデルコンテンツのロックを表します。
    /// </summary>
    public class ContentLock
    {
        /// <summary>
        /// パラメータ値から<see cref="ContentLock"/> 型のインスタンスを初期化して返します。
        /// </summary>
        /// <param name="value">文字列表現</param>
        /// <returns>初期化されたインスタンス</returns>
        public static ContentLock Parse(string value)
        {
            // Unlike TryParse, a null line is an error here rather than a false result.
            if (value == null) { throw new ArgumentNullException("value"); }

            // The line must split into exactly six fields: schema@content | [domain\]osUser |
            // machine | mandator\startUser | r or w | timestamp. A '|' inside any value changes
            // the count, and the line is rejected.
            var splitted = value.Split("|".ToCharArray());
            if (splitted.Length != 6) { throw new FormatException("Unexpected count of lock entry elements."); }

            // load values from parts
            var idParts = splitted[0].Split("@".ToCharArray());
            // A first field without '@' makes idParts[1] throw IndexOutOfRangeException; text after
            // a second '@' is dropped.
            var schemaId = new SchemaId(idParts[0]);
            var contentId = new ContentId(idParts[1]);
            var lockType = ContentLockType.None;
            // The comparison ignores case, so 'W' and 'R' are accepted too. Anything else,
            // including an empty field, throws FormatException.
            if (splitted[4].Equals("w", StringComparison.OrdinalIgnoreCase)) { lockType = ContentLockType.Write; }
            else if (splitted[4].Equals("r", StringComparison.OrdinalIgnoreCase)) { lockType = ContentLockType.Read; }
            else { throw new FormatException("Invalid lock type."); }
            // The machine name is taken as is. An empty field is allowed, because the setter
            // rejects only null.
            var machineName = splitted[2];
            var operatingSystemUserName = String.Empty;
            var operatingSystemUserDomainName = String.Empty;
            var startInfoUserName = String.Empty;
            var startInfoMandator = String.Empty;
            if (splitted[1].Contains("\\"))
            {
                // As with the id field, any text after a second backslash is dropped.
                var userParts = splitted[1].Split("\\".ToCharArray());
                operatingSystemUserDomainName = userParts[0];
                operatingSystemUserName = userParts[1];
            }
            else { operatingSystemUserName = splitted[1]; }
            // The fourth field must contain a backslash; without one startInfoParts[1] throws
            // IndexOutOfRangeException rather than FormatException. Text after a second backslash
            // is dropped.
            var startInfoParts = splitted[3].Split("\\".ToCharArray());
            startInfoMandator = startInfoParts[0];
            startInfoUserName = startInfoParts[1];
            // The timestamp is read with the invariant culture, the same culture ToString writes
            // with. A value that cannot be parsed throws FormatException.
            var timestamp = DateTime.Parse(splitted[5], CultureInfo.InvariantCulture);

            // Every value passes through the validating setters again, but Split never yields null
            // and None was already rejected above.
            return new ContentLock(schemaId, contentId, lockType, machineName, operatingSystemUserName,
                operatingSystemUserDomainName, startInfoUserName, startInfoMandator, timestamp);
        }

        /// <summary>
        /// パラメータ値から<see cref="ContentLock"/> 型のインスタンスを初期化して返します。
        /// </summary>
        /// <param name="value">文字列表現</param>
        /// <param name="result">返値を格納する変数</param>
        /// <returns>処理が成功した場合は true</returns>
        public static bool TryParse(string value, out ContentLock result)
        {
            // result stays null unless every step below succeeds. success is set only at the very
            // end.
            result = null;
            bool success = false;

            // Any exception inside is swallowed by the empty catch and reported as false. This
            // includes IndexOutOfRangeException from a field missing its '@' or backslash, and
            // anything thrown by the SchemaId or ContentId constructors.
            try
            {
                // A null value skips all parsing and returns false.
                if (value != null)
                {
                    // Uses the same six-field layout as Parse. A different field count returns
                    // false instead of throwing.
                    var splitted = value.Split("|".ToCharArray());
                    if (splitted.Length == 6)
                    {
                        // load values from parts
                        var idParts = splitted[0].Split("@".ToCharArray());
                        var schemaId = new SchemaId(idParts[0]);
                        var contentId = new ContentId(idParts[1]);
                        var lockType = ContentLockType.None;
                        if (splitted[4].Equals("w", StringComparison.OrdinalIgnoreCase)) { lockType = ContentLockType.Write; }
                        else if (splitted[4].Equals("r", StringComparison.OrdinalIgnoreCase)) { lockType = ContentLockType.Read; }
                        // Unlike Parse, an unknown lock type leaves lockType at None, so no
                        // instance is built and the method returns false.
                        if (lockType == ContentLockType.Read || lockType == ContentLockType.Write)
                        {
                            var machineName = splitted[2];
                            var operatingSystemUserName = String.Empty;
                            var operatingSystemUserDomainName = String.Empty;
                            var startInfoUserName = String.Empty;
                            var startInfoMandator = String.Empty;
                            if (splitted[1].Contains("\\"))
                            {
                                var userParts = splitted[1].Split("\\".ToCharArray());
                                operatingSystemUserDomainName = userParts[0];
                                operatingSystemUserName = userParts[1];
                            }
                            else { operatingSystemUserName = splitted[1]; }
                            var startInfoParts = splitted[3].Split("\\".ToCharArray());
                            startInfoMandator = startInfoParts[0];
                            startInfoUserName = startInfoParts[1];
                            // The initial value is overwritten by the out argument of
                            // DateTime.TryParse. If parsing fails, nothing is built and success
                            // stays false.
                            var timestamp = DateTime.Now;
                            if (DateTime.TryParse(splitted[5], CultureInfo.InvariantCulture, DateTimeStyles.None, out timestamp))
                            {
                                result = new ContentLock(schemaId, contentId, lockType, machineName, operatingSystemUserName,
                                        operatingSystemUserDomainName, startInfoUserName, startInfoMandator, timestamp);
                                // This is the only path that reports success.
                                success = true;
                            }
                        }
                    }
                }
            }
            catch { }

            return success;
        }

        /// <summary>
        /// <see cref="ContentLock"/> 型のインスタンスを初期化します。
        /// <para>パラメータ: -</para>
        /// </summary>
        public ContentLock(SchemaId schemaId, ContentId contentId, ContentLockType lockType)
        {
            // This constructor is for a new lock taken by this process. Timestamp keeps its field
            // initializer value, which is the construction time.
            SchemaId = schemaId;
            ContentId = contentId;
            LockType = lockType;

            MachineName = Environment.MachineName;
            OperatingSystemUserName = Environment.UserName;
            OperatingSystemUserDomainName = Environment.UserDomainName;
            // StartInfo supplies the application user and mandator. These two, plus the machine,
            // OS user and domain, are the five fields ContentReaderWriterLock compares to decide
            // whether an existing lock has the same owner.
            StartInfoUserName = StartInfo.Instance.UserName;
            StartInfoMandator = StartInfo.Instance.Mandator;
        }

        /// <summary>
        /// <see cref="ContentLock"/> 型のインスタンスを初期化します。
        /// </summary>
        public ContentLock(SchemaId schemaId, ContentId contentId, ContentLockType lockType,
            string machineName, string operatingSystemUserName, string operatingSystemUserDomainName,
            string startInfoUserName, string startInfoMandator, DateTime timestamp)
        {
            // Parse and TryParse use this constructor. A null string or LockType None throws here
            // through the setters.
            SchemaId = schemaId;
            ContentId = contentId;
            LockType = lockType;
            MachineName = machineName;
            OperatingSystemUserName = operatingSystemUserName;
            OperatingSystemUserDomainName = operatingSystemUserDomainName;
            StartInfoUserName = startInfoUserName;
            StartInfoMandator = startInfoMandator;
            Timestamp = timestamp;
        }

        ContentLockType m_LockType;
        /// <summary>
        /// ロックタイプを取得もしくは設定します。
        /// </summary>
        /// <exception cref="System.ArgumentException">
        /// <paramref name="value"/> が <see cref="ContentLockType.None"/>.</exception>
        public ContentLockType LockType
        {
            get { return m_LockType; }
            private set
            {
                // None is refused here, which is why ToString's switch only has to handle Read and
                // Write.
                if (value == ContentLockType.None) { throw new ArgumentException("Lock type has to be read or write.", "value"); }
                m_LockType = value;
            }
        }

        /// <summary>
        /// The field initializers give non-null defaults, but both constructors overwrite SchemaId
        /// and ContentId before they return.
        /// </summary>
        SchemaId m_SchemaId = Id<SchemaId>.Empty;
        /// <summary>
        /// モデルコンテンツを含んでいるスキーマのIDを取得もしくは設定します。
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
        /// コンテンツのIDを取得もしくは設定します。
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

        /// <summary>
        /// The string fields start as empty strings. The environment or parsed values replace them
        /// in each constructor.
        /// </summary>
        string m_MachineName = String.Empty;
        /// <summary>
        /// マシン名を取得もしくは設定します。
        /// </summary>
        /// <exception cref="System.ArgumentNullException"><paramref name="value"/> が null です。</exception>
        public string MachineName
        {
            get { return m_MachineName; }
            private set
            {
                if (value == null) { throw new ArgumentNullException("value"); }
                m_MachineName = value;
            }
        }

        string m_OperatingSystemUserName = String.Empty;
        /// <summary>
        /// OSのユーザー名を取得もしくは設定します。
        /// </summary>
        /// <exception cref="System.ArgumentNullException"><paramref name="value"/> が null です。</exception>
        public string OperatingSystemUserName
        {
            get { return m_OperatingSystemUserName; }
            private set
            {
                if (value == null) { throw new ArgumentNullException("value"); }
                m_OperatingSystemUserName = value;
            }
        }

        string m_OperatingSystemUserDomainName = String.Empty;
        /// <summary>
        /// OSのユーザードメイン名を取得もしくは設定します。
        /// </summary>
        /// <exception cref="System.ArgumentNullException"><paramref name="value"/> が null です。</exception>
        public string OperatingSystemUserDomainName
        {
            get { return m_OperatingSystemUserDomainName; }
            private set
            {
                if (value == null) { throw new ArgumentNullException("value"); }
                m_OperatingSystemUserDomainName = value;
            }
        }

        string m_StartInfoUserName = String.Empty;
        /// <summary>
        /// モデルコンテンツを含んでいるアプリケーションのユーザー名を取得もしくは設定します。
        /// </summary>
        /// <exception cref="System.ArgumentNullException"><paramref name="value"/> が null です。</exception>
        public string StartInfoUserName
        {
            get { return m_StartInfoUserName; }
            private set
            {
                if (value == null) { throw new ArgumentNullException("value"); }
                m_StartInfoUserName = value;
            }
        }

        string m_StartInfoMandator = String.Empty;
        /// <summary>
        /// モデルコンテンツを含んでいるアプリケーションのマンダントを取得もしくは設定します。
        /// </summary>
        /// <exception cref="System.ArgumentNullException"><paramref name="value"/> が null です。</exception>
        public string StartInfoMandator
        {
            get { return m_StartInfoMandator; }
            private set
            {
                if (value == null) { throw new ArgumentNullException("value"); }
                m_StartInfoMandator = value;
            }
        }

        /// <summary>
        /// Initialized to the creation time. Only the nine-argument constructor replaces it.
        /// </summary>
        DateTime m_Timestamp = DateTime.Now;
        /// <summary>
        /// ロックをかけた時刻を取得もしくは設定します。
        /// </summary>
        public DateTime Timestamp
        {
            get { return m_Timestamp; }
            private set { m_Timestamp = value; }
        }

        /// <summary>
        /// 等価の文字列表現を返します。
        /// </summary>
        /// <returns>等価の文字列表現</returns>
        public override string ToString()
        {
            // Builds the same six-field layout that Parse reads, so parsing the result gives back
            // the ids, owner fields and lock type. The timestamp comes back to the whole second.
            var result = new StringBuilder();
            result.Append(SchemaId.ToString()); result.Append("@");
            result.Append(ContentId.ToString()); result.Append("|");
            // The domain and its backslash are written only when the domain is not empty. Domain
            // 'D' with user 'U' gives 'D\U'; an empty domain gives just 'U', which Parse maps back
            // to an empty domain.
            if (!String.IsNullOrEmpty(OperatingSystemUserDomainName))
            {
                result.Append(OperatingSystemUserDomainName); result.Append("\\");
            }
            result.Append(OperatingSystemUserName); result.Append("|");
            result.Append(MachineName); result.Append("|");
            // The backslash is written even when the mandator is empty, so the fourth field always
            // contains one, as Parse requires. An empty mandator with user 'U' gives '\U', which
            // splits into "" and "U".
            result.Append(StartInfoMandator); result.Append("\\");
            result.Append(StartInfoUserName); result.Append("|");
            switch (LockType)
            {
                case ContentLockType.Read: result.Append("r"); break;
                case ContentLockType.Write: result.Append("w"); break;
            }
            result.Append("|");
            // Uses the invariant culture's default format, which Parse and TryParse read with the
            // same culture. Fractions of a second are not written.
            result.Append(Timestamp.ToString(CultureInfo.InvariantCulture));
            return result.ToString();
        }
    }
}
