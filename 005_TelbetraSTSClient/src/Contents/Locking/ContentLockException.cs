using System;
using System.Runtime.Serialization;
using System.Security.Permissions;

namespace Telbetra.STS.Client.Contents.Locking
{
    /// <summary>
    /// コンテンツのロックの例外を表します。
    /// </summary>
    [Serializable()]
    public class ContentLockException : Exception
    {
        /// <summary>
        /// <see cref="ContentLockException"/> 型のインスタンスを初期化します。
        /// <para>パラメータ: -</para>
        /// </summary>
        public ContentLockException() { }

        /// <summary>
        /// <see cref="ContentLockException"/> 型のインスタンスを初期化します。
        /// </summary>
        /// <param name="message">エラー メッセージ</param>
        public ContentLockException(string message) : base(message) { }

        /// <summary>
        /// <see cref="ContentLockException"/> 型のインスタンスを初期化します。
        /// </summary>
        /// <param name="message">エラー メッセージ</param>
        /// <param name="innerException">
        /// この例外の原因となった例外。内部例外が指定されていない場合は null 参照
        /// </param>
        public ContentLockException(string message, Exception innerException) : base(message, innerException) { }

        /// <summary>
        /// <see cref="ContentLockException"/> 型のインスタンスを初期化します。
        /// </summary>
        /// <param name="info">
        /// スローされている例外に関するシリアル化されたオブジェクト データを含む SerializationInfo。
        /// </param>
        /// <param name="context">
        /// 転送元または転送先に関するコンテキスト情報を含む StreamingContext。
        /// </param>
        /// <exception cref="System.Runtime.Serialization.SerializationException">クラス名がない場合。</exception>
        /// <exception cref="System.ArgumentNullException">info パラメーターが null 参照です。</exception>
        protected ContentLockException(SerializationInfo info, StreamingContext context) : base(info, context) { }

        /// <summary>
        /// 指定したシリアル化情報と、例外に関する呼び出し元のコンテキスト情報を使用して、
        /// SerializationInfo オブジェクトにオブジェクト データを保存します。
        /// </summary>
        /// <param name="info">
        /// スローされる例外に関するシリアル化されたオブジェクト データを含む SerializationInfo。
        /// </param>
        /// <param name="context">
        /// 転送元または転送先に関するコンテキスト情報を含む StreamingContext。
        /// </param>
        [SecurityPermission(SecurityAction.Demand, SerializationFormatter = true)]
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // The class adds no fields, so the base data is all there is to store. This override
            // and the protected serialization constructor let the exception be serialized; a field
            // added later must be written here and read back in that constructor, or it is lost
            // when the exception is serialized.
            base.GetObjectData(info, context);
        }
    }
}
