using System;
using System.Threading;
using System.Threading.Tasks;
using Telbetra.STS.Client.Contents;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Contents;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client
{
    /// <summary>
    /// スキーマサーバにアクセスするサービスを表します。
    /// </summary>
    public interface IClientSchemaEndpoint : ISchemaEndpoint
    {
        /// <summary>
        /// コンテンツのダウンロードの進捗状況が変化したことを表すイベントです。
        /// </summary>
        event EventHandler<ContentDownloadProgressChangedEventArgs> ContentDownloadProgressChanged;

        /// <summary>
        /// コンテンツのダウンロードが完了したときに発生するイベントです。
        /// </summary>
        event EventHandler<ContentDownloadCompletedEventArgs> ContentDownloadCompleted;

        /// <summary>
        /// コンテンツのインポートが完了したときに発生するイベントです。
        /// </summary>
        event EventHandler<ContentImportCompletedEventArgs> ContentImportCompleted;

        /// <summary>
        /// コンテンツのエクスポートが完了したときに発生するイベントです。
        /// </summary>
        event EventHandler<ContentExportCompletedEventArgs> ContentExportCompleted;

        /// <summary>
        /// コンテンツ配信サーバを取得します。
        /// </summary>
        ContentServer ContentServer { get; }

        /// <summary>
        /// スキーマ配信サーバを取得します。
        /// </summary>
        SchemaServer SchemaServer { get; }

        /// <summary>
        /// システムサーバ・エンドポイントを取得します。
        /// </summary>
        IClientSystemEndpoint SystemEndpoint { get; }

        /// <summary>
        /// スキーマがサポートしている言語を返します。
        /// </summary>
        /// <returns>サポートしている言語のコレクション</returns>
        /// <exception cref="STS.Shared.SchemaException">スキーマでのエラー
        /// <list type="bullet">
        /// <item><description><see cref="Shared.Resources.ErrorStrings.UnexpectedError"/></description></item>
        /// </list>
        /// </exception>
        /// <exception cref="System.ServiceModel.CommunicationException">
        /// サーバ通信での復旧不能なエラー。エンドポイントは異常状態になります。
        /// <list type="bullet">
        /// <item><description><see cref="Shared.Resources.ErrorStrings.CannotEstablishCommunicationChannel"/></description></item>
        /// </list>
        /// </exception>
        /// <exception cref="System.TimeoutException">
        /// 通信タイムアウト。操作の再試行が求められることがあります。
        /// エンドポイントはこの例外で異常状態にはなりません。
        /// </exception>
        LanguageId[] GetSupportedLanguages();

        /// <summary>
        /// コンテンツのアクセス情報を取得します。
        /// </summary>
        /// <param name="contentReleaseInfo">公開情報</param>
        /// <returns>アクセス情報</returns>
        ContentAccessInfo GetContentAccess(ContentReleaseInfo contentReleaseInfo);

        /// <summary>
        /// コンテンツのアクセス情報を取得します。
        /// </summary>
        /// <param name="contentReleaseInfo">公開情報</param>
        /// <param name="tag">タグ</param>
        /// <returns>アクセス情報</returns>
        ContentAccessInfo GetContentAccess(ContentReleaseInfo contentReleaseInfo, ContentTag tag);

        /// <summary>
        /// コンテンツファイルと証明書を全てダウンロードします。
        /// </summary>
        /// <param name="contentReleaseInfo">公開情報</param>
        /// <returns>暗黙的な非同期処理</returns>
        Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo);

        /// <summary>
        /// コンテンツファイルと証明書を全てダウンロードします。
        /// パラメータ: cancellationToken
        /// </summary>
        /// <param name="contentReleaseInfo">公開情報</param>
        /// <returns>暗黙的な非同期処理</returns>
        Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, CancellationToken cancellationToken);

        /// <summary>
        /// コンテンツファイルと証明書を全てダウンロードします。
        /// パラメータ: tag
        /// </summary>
        /// <param name="contentReleaseInfo">公開情報</param>
        /// <param name="tag">タグ</param>
        /// <returns>暗黙的な非同期処理</returns>
        Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag);

        /// <summary>
        /// コンテンツファイルと証明書を全てダウンロードします。
        /// </summary>
        /// <param name="contentReleaseInfo">公開情報</param>
        /// <param name="tag">タグ</param>
        /// <returns>暗黙的な非同期処理</returns>
        Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, CancellationToken cancellationToken);

        /// <summary>
        /// 指定したコンテンツファイルのみをダウンロードします。
        /// </summary>
        /// <param name="contentReleaseInfo">公開情報</param>
        /// <param name="tag">タグ</param>
        /// <param name="contentFiles">ダウンロードするコンテンツファイル</param>
        /// <returns>暗黙的な非同期処理</returns>
        Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, ContentFile[] contentFiles);

        /// <summary>
        /// 指定したコンテンツファイルのみをダウンロードします。
        /// </summary>
        /// <param name="contentReleaseInfo">公開情報</param>
        /// <param name="tag">タグ</param>
        /// <param name="contentFiles">ダウンロードするコンテンツファイル</param>
        /// <returns>暗黙的な非同期処理</returns>
        Task DownloadContentAsync(ContentReleaseInfo contentReleaseInfo, ContentTag tag, ContentFile[] contentFiles, CancellationToken cancellationToken);

        /// <summary>
        /// ローカル モデルコンテンツ一覧からコンテンツを削除します。
        /// </summary>
        /// <param name="contentIds">コンテンツIDのコレクション</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="contentIds"/> が null です。</exception>
        /// <exception cref="System.InvalidOperationException">内部エラー</exception>
        /// <exception cref="STS.Shared.Contents.ContentIOException">コンテンツの入出力での復旧不能なエラー</exception>
        void DeleteLocalContents(ContentId[] contentIds);

        /// <summary>
        /// ローカル モデルコンテンツ一覧からコンテンツを削除します。
        /// </summary>
        /// <param name="contentIds">コンテンツIDのコレクション</param>
        /// <param name="preserve">モデルコンテンツの復元を保存する場合は true</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="contentIds"/> が null です。</exception>
        /// <exception cref="System.InvalidOperationException">内部エラー</exception>
        /// <exception cref="STS.Shared.Contents.ContentIOException">コンテンツの入出力での復旧不能なエラー</exception>
        void DeleteLocalContents(ContentId[] contentIds, bool preserve);

        /// <summary>
        /// ローカル モデルコンテンツ一覧からコンテンツを削除します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <exception cref="System.InvalidOperationException">内部エラー</exception>
        /// <exception cref="STS.Shared.Contents.ContentIOException">コンテンツの入出力での復旧不能なエラー</exception>
        void DeleteLocalContent(ContentId contentId);

        /// <summary>
        /// ローカル モデルコンテンツ一覧にコンテンツのIDが含まれているかどうかを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>含まれている場合は true</returns>
        bool HasLocalContent(ContentId contentId);

        /// <summary>
        /// ローカル モデルコンテンツの一覧を取得します。
        /// </summary>
        /// <returns>一覧</returns>
        ContentLocal[] GetLocalContents();

        /// <summary>
        /// ローカル モデルコンテンツの一覧を取得します。
        /// </summary>
        /// <param name="ignoreStatus">ステータスを無視して取得する場合は true</param>
        /// <returns>一覧</returns>
        ContentLocal[] GetLocalContents(bool ignoreStatus);

        /// <summary>
        /// ローカル モデルコンテンツの一覧を取得します。
        /// </summary>
        /// <param name="languageIds">取得するコンテンツの言語ID</param>
        /// <returns>一覧</returns>
        ContentLocal[] GetLocalContents(LanguageId[] languageIds);

        /// <summary>
        /// ローカル モデルコンテンツの一覧を取得します。
        /// </summary>
        /// <param name="languageIds">取得するコンテンツの言語ID</param>
        /// <param name="ignoreStatus">ステータスを無視して取得する場合は true</param>
        /// <returns>一覧</returns>
        ContentLocal[] GetLocalContents(LanguageId[] languageIds, bool ignoreStatus);


        /// <summary>
        /// ローカル モデルコンテンツを取得します。
        /// </summary>
        /// <param name="contentId">取得するコンテンツのID</param>
        /// <returns>モデルコンテンツ</returns>
        ContentLocal GetLocalContent(ContentId contentId);

        /// <summary>
        /// ローカル モデルコンテンツを取得します。
        /// </summary>
        /// <param name="tag">取得するコンテンツのタグ</param>
        /// <returns>モデルコンテンツ</returns>
        ContentLocal GetLocalContent(ContentTag tag);

        /// <summary>
        /// 公開済みコンテンツ情報の一覧を取得します。
        /// </summary>
        /// <param name="languageIds">取得するコンテンツの言語ID</param>
        /// <param name="tag">コンテンツのタグ</param>
        /// <returns>公開情報の一覧</returns>
        ContentReleaseInfo[] GetReleasedContents(LanguageId[] languageIds, ContentTag tag);

        /// <summary>
        /// 公開済みコンテンツ情報の一覧を取得します。
        /// </summary>
        /// <param name="languageIds">取得するコンテンツの言語ID</param>
        /// <param name="tag">コンテンツのタグ</param>
        /// <param name="excludeLocalContents">ローカルコンテンツを除外する</param>
        /// <returns>公開情報の一覧</returns>
        ContentReleaseInfo[] GetReleasedContents(LanguageId[] languageIds, ContentTag tag, bool excludeLocalContents);

        /// <summary>
        /// スキーマサーバ上でのコンテンツの有効性を返します。
        /// </summary>
        /// <param name="languageIds">言語ID</param>
        /// <param name="tag">タグ</param>
        /// <returns>有効性情報</returns>
        ContentAvailabilityInfo CheckContentAvailability(LanguageId[] languageIds, ContentTag tag);

        /// <summary>
        /// ディレクトリにコンテンツをエクスポートします。
        /// </summary>
        /// <param name="directory">ディレクトリ</param>
        /// <param name="contentId">コンテンツID</param>
        /// <exception cref="System.ArgumentNullException"><paramref name="directory"/> が null です。</exception>
        /// <exception cref="System.IO.DirectoryNotFoundException"><paramref name="directory"/> が見つかりません。</exception>
        /// <exception cref="System.ArgumentException"><paramref name="directory"/> が空白もしくはストレージの配下に位置しています。</exception>
        /// <exception cref="STS.Shared.Contents.ContentException">コンテンツが見つからないもしくはキャッシュされていません。</exception>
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
        /// <exception cref="STS.Shared.Contents.ContentException">コンテンツがストレージに見つかりました。</exception>
        void ImportContentFromDirectory(string directory);

        /// <summary>
        /// コンテンツメタ情報があり、コンテンツファイルが全て揃っているかどうかを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>真 - コンテンツは有効、偽 - コンテンツは無効（キャッシュされていない）</returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="contentId"/> が null です。</exception>
        /// <exception cref="STS.Shared.Contents.ContentException">コンテンツが見つかりません(をロードできません）</exception>
        bool IsValid(ContentId contentId);

        /// <summary>
        /// コンテンツストレージの整合性を検証します。
        /// </summary>
        void ValidateStorage();

        /// <summary>
        /// コンテンツ一時データを管理するオブジェクトのローカルURIを返します。
        /// </summary>
        /// <param name="contentId">コンテンツID</param>
        /// <returns>一時データのローカルURI</returns>
        /// <exception cref="System.ArgumentNullException"><paramref name="contentId"/> が null です。</exception>
        ContentAppendix GetAppendix(ContentId contentId);
    }
}
