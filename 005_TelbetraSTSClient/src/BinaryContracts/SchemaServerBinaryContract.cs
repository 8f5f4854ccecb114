using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Telbetra.STS.Client.BinaryContracts
{
    /// <summary>
    /// バイナリコントラクトベースとなるスキーマサーバのクラスを表します。
    /// </summary>
    [Serializable()]
    public class SchemaServerBinaryContract : ISerializable
    {
        /// <summary>
        /// Stored with the data. Data of this version or lower is read; a higher version throws
        /// SerializationException. Raise it when the stored entries change, and keep reading the
        /// older layouts.
        /// </summary>
        const int ObjectVersion = 1;

        SchemaServer m_Value;
        /// <summary>
        /// バイナリコントラクトの値を取得もしくは設定します。
        /// </summary>
        public SchemaServer Value
        {
            get { return m_Value; }
            private set
            {
                if (value == null) { throw new ArgumentNullException("value"); }
                m_Value = value;
            }
        }

        /// <summary>
        /// <see cref="SchemaServerBinaryContract"/> 型のインスタンスを初期化します。
        /// <para>パラメータ: -</para>
        /// </summary>
        protected SchemaServerBinaryContract() { }

        /// <summary>
        /// <see cref="SchemaServerBinaryContract"/> 型のインスタンスを初期化します。
        /// </summary>
        /// <param name="value">値</param>
        public SchemaServerBinaryContract(SchemaServer value) { Value = value; }

        /// <summary>
        /// <see cref="SchemaServerBinaryContract"/> 型のインスタンスを初期化します。
        /// </summary>
        /// <param name="info">シリアライズに必要なデータを取得する SerializationInfo オブジェクト。</param>
        /// <param name="context">逆シリアル化中に使用して目的のオブジェクトを取得できる StreamingContext オブジェクト。</param>
        protected SchemaServerBinaryContract(SerializationInfo info, StreamingContext context)
        {
            // GetInt32 throws SerializationException when the entry is absent, so data without a
            // version is refused.
            var version = info.GetInt32("ObjectVersion");
            if (version > ObjectVersion) { throw new SerializationException(String.Format(CultureInfo.InvariantCulture, "Unexpected object version: {0}.", version)); }
            Value = new SchemaServer((Uri)info.GetValue("Uri", typeof(Uri)));
        }

        /// <summary>
        /// <see cref="SerializationInfo"/> にオブジェクト データを設定します。
        /// </summary>
        /// <param name="info">シリアル化に必要なデータを保持する SerializationInfo オブジェクト。</param>
        /// <param name="context">転送元または転送先に関するコンテキスト情報を含む StreamingContext。</param>
        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Entry names must match those read in the serialization constructor.
            info.AddValue("ObjectVersion", ObjectVersion);
            info.AddValue("Uri", Value.Uri);
        }
    }
}
