using System;
using System.Collections.Generic;
using System.IO;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared;

namespace Telbetra.STS.Client.Contents
{
    /// <summary>
    /// モデルコンテンツを管理するインターフェースを表します。
    /// </summary>
    internal interface IContentLocalStorage : IEnumerable<ContentLocal>
    {
        /// <summary>
        /// コンテンツのインポートが完了したときに発生するイベントです。
        /// </summary>
        event EventHandler<ContentImportCompletedEventArgs> ImportCompleted;

        /// <summary>
        /// コンテンツのエクスポートが完了したときに発生するイベントです。
        /// </summary>
        event EventHandler<ContentExportCompletedEventArgs> ExportCompleted;

        /// <summary>
        /// モデルコンテンツの物理的な位置を取得します。
        /// </summary>
        string Location { get; }

        /// <summary>
        /// モデルコンテンツを含んでいるスキーマのIDを取得します。
        /// </summary>
        SchemaId SchemaId { get; }

        /// <summary>
        /// コレクション内のモデルコンテンツの数を取得します。
        /// </summary>
        int Count { get; }

        /// <summary>
        /// コレクションからすべてのモデルコンテンツを削除します。
        /// </summary>
        /// <exception cref="ContentIOException">コンテンツの入出力での復旧不能なエラー</exception>
        void Clear();

        /// <summary>
        /// モデルコンテンツを削除します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="contentId"/> が null です。</exception>
        /// <exception cref="ContentIOException">コンテンツの入出力での復旧不能なエラー</exception>
        void Remove(ContentId contentId);

        /// <summary>
        /// モデルコンテンツを削除します。
        /// </summary>
        /// <param name="contentIds">コンテンツIDのコレクション</param>
        /// <exception cref="ContentIOException">コンテンツの入出力での復旧不能なエラー</exception>
        void Remove(ContentId[] contentIds);

        /// <summary>
        /// コレクション内にIDを持つコンテンツが含まれているかどうかを返します。
        /// </summary>
        /// <param name="contentId">コンテンツのID</param>
        /// <returns>含まれていればtrue</returns>
        bool Contains(ContentId contentId);

        /// <summary>
        /// 指定したIDを持つ要素がコレクションに含まれている場合は、その要素を返します。
        /// </summary>
        /// <param name="contentId">コンテンツのID</param>
        /// <param name="value">指定したIDを持つ要素。このパラメータが初期化されていない状態で渡されます。</param>
        /// <returns>指定したキーを持つ要素を取得できれば true。それ以外の場合は false。</returns>
        bool TryGetValue(ContentId contentId, out ContentLocal value);

        /// <summary>
        /// IDに対応する値を取得します。
        /// </summary>
        /// <param name="contentId">コンテンツのID</param>
        /// <returns>項目</returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="contentId"/> が null です。</exception>
        /// <exception cref="ContentIOException">コンテンツのロードでのエラー</exception>
        /// <exception cref="System.IO.InvalidDataException">データの形式エラー</exception>
        ContentLocal GetValue(ContentId contentId);

        /// <summary>
        /// コレクション内の指定したキーを持つ値が格納されているコレクションを取得します。
        /// </summary>
        /// <returns>値が格納された System.Collections.Generic.ICollection（TValue）。配列内の要素の順序は保証されません。</returns>
        /// <exception cref="ContentIOException">コンテンツのロードでのエラー</exception>
        ContentLocal[] GetValues();

        /// <summary>
        /// モデルコンテンツを追加します。
        /// </summary>
        /// <param name="contentLocalInfo">ローカルコンテンツ情報（不変）</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="contentLocalInfo"/> が null です。</exception>
        /// <exception cref="ContentIOException">コンテンツの入出力での復旧不能なエラー</exception>
        void Add(ContentLocalInfo contentLocalInfo);

        /// <summary>
        /// ディレクトリにコンテンツをエクスポートします。
        /// </summary>
        /// <param name="directory">ディレクトリ</param>
        /// <param name="contentId">コンテンツID</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="directory"/> が null です。</exception>
        /// <exception cref="System.IO.DirectoryNotFoundException"><paramref name="directory"/> が見つかりません。</exception>
        /// <exception cref="System.ArgumentException"><paramref name="directory"/> が空白もしくはストレージの配下に位置しています。</exception>
        /// <exception cref="ContentException">コンテンツが見つからないもしくはキャッシュされていません。</exception>
        void ExportContentToDirectory(string directory, ContentId contentId);

        /// <summary>
        /// ディレクトリからコンテンツをインポートします。
        /// </summary>
        /// <param name="directory">ディレクトリ</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="directory"/> が null です。</exception>
        /// <exception cref="System.IO.DirectoryNotFoundException"><paramref name="directory"/> が見つかりません。</exception>
        /// <exception cref="System.ArgumentException"><paramref name="directory"/> が空白もしくはストレージの配下に位置しています。</exception>
        /// <exception cref="System.IO.FileNotFoundException">必要なメタ情報ファイルが見つかりません。</exception>
        /// <exception cref="System.IO.FileFormatException">メタ情報ファイルの形式が無効です。</exception>
        /// <exception cref="ContentException">コンテンツがストレージに見つかりました。</exception>
        void ImportContentFromDirectory(string directory);

        /// <summary>
        /// コンテンツメタ情報があり、コンテンツファイルが全て揃っているかどうかを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>真 - コンテンツは有効、偽 - コンテンツは無効（キャッシュされていない）</returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="contentId"/> が null です。</exception>
        /// <exception cref="ContentException">コンテンツが見つかりません(をロードできません）</exception>
        bool IsValid(ContentId contentId);

        /// <summary>
        /// ストレージの整合性を検証します。
        /// </summary>
        void Validate();

        /// <summary>
        /// 指定したコンテンツが存在しているか返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>存在している場合は真</returns>
        bool IsLocal(ContentId contentId);

        /// <summary>
        /// 共通証明書のファイルがパソコンの中に存在しているかどうかを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>存在している場合は真</returns>
        bool IsCertificateFileLocal(ContentId contentId);

        /// <summary>
        /// コンテンツファイルがパソコンの中に存在しているかどうかを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <param name="fileId">ファイルID</param>
        /// <returns>存在している場合は真</returns>
        bool IsContentFileLocal(ContentId contentId, ContentFileId fileId);

        /// <summary>
        /// 証明書のファイルがパソコンの中に存在しているかどうかを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <param name="fileId">ファイルID</param>
        /// <returns>存在している場合は真</returns>
        bool IsSignatureFileLocal(ContentId contentId, ContentFileId fileId);

        /// <summary>
        /// モデルコンテンツのディレクトリ名を返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>ファイル名</returns>
        string GetDirectory(ContentId contentId);

        /// <summary>
        /// コンテンツファイルを管理するオブジェクトのローカルURIを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <param name="fileId">コンテンツファイルのID</param>
        string GetContentFileName(ContentId contentId, ContentFileId fileId);

        /// <summary>
        /// 共通証明書ファイルを管理するオブジェクトのローカルURIを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>ファイル名</returns>
        string GetCertificateFileName(ContentId contentId);

        /// <summary>
        /// コンテンツファイルに対して、証明書ファイルを管理するオブジェクトのローカルURIを返します。
        /// </summary>
        /// <param name="contentId">コンテンツのID</param>
        /// <param name="fileId">ファイルのID</param>
        /// <returns>ファイル名</returns>
        string GetSignatureFileName(ContentId contentId, ContentFileId fileId);

        /// <summary>
        /// コンテンツ一時データを管理するオブジェクトのローカルURIを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>一時データのローカルURI</returns>
        ContentAppendix GetAppendix(ContentId contentId);
    }
}
