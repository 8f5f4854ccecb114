namespace Telbetra.STS.Client.Contents.Locking
{
    /// <summary>
    /// コンテンツのロックのタイプを表します。
    /// </summary>
    public enum ContentLockType : int
    {
        /// <summary>
        /// ロックなし。
        /// </summary>
        None = 0,

        /// <summary>
        /// 読み取りロック。
        /// </summary>
        Read = 1,

        /// <summary>
        /// 書き込みロック。
        /// </summary>
        Write = 2,
    }
}
