using Telbetra.Framework.Ipc.Services;
using Telbetra.STS.Shared;
using Telbetra.STS.Shared.Globalization;

namespace Telbetra.STS.Client
{
    /// <summary>
    /// システムサーバにアクセスするサービスを表します。
    /// </summary>
    public interface IClientSystemEndpoint : ISystemEndpoint
    {
        /// <summary>
        /// システムがリクエストされたコンテンツを生成する際に使用した言語のコレクションを返します。
        /// </summary>
        /// <returns>現在の適用言語</returns>
        /// <exception cref="STS.Shared.SystemException">
        /// システム エラー
        /// <list type="bullet">
        /// <item><description><see cref="Shared.Resources.ErrorStrings.ApplicableLanguagesNotFound"/></description></item>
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
        /// </exception>
        LanguageId[] GetApplicableLanguages();

        /// <summary>
        /// 指定したサービスを実行します。
        /// </summary>
        /// <param name="request">リクエスト情報</param>
        /// <param name="svcname">サービス名</param>
        /// <param name="workAsync">非同期で処理するかどうか</param>
        /// <returns>サービスの結果</returns>
        ServiceResult ExecuteService(ServiceRequest request, string svcname, bool workAsync);

        /// <summary>
        /// 非同期の結果を取得します。
        /// </summary>
        /// <param name="request">リクエスト情報</param>
        /// <returns>サービスの結果</returns>
        ServiceResult GetAsyncResult(ServiceRequest request);
    }
}
