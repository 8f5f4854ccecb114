using Telbetra.STS.Shared.Contents;
using System;

namespace Telbetra.STS.Client.Contents
{
    /// <summary>콘텐츠 수입 완료 이벤트 매개변수 입니다.</summary>
    public class ContentImportCompletedEventArgs : EventArgs
    {
        #region Fields

        private ContentLocalInfo m_Info;

        #endregion

        #region Constructors

        /// <summary>
        /// <see cref="ContentImportCompletedEventArgs"/>의 새 인스턴스를 초기화합니다.
        /// </summary>
        /// <param name="info">로컬 콘텐츠 정보</param>
        public ContentImportCompletedEventArgs(ContentLocalInfo info)
        {
            Info = info;
        }

        #endregion

        #region Properties

        /// <summary>로컬 콘텐츠 정보를 구합니다.</summary>
        public ContentLocalInfo Info
        {
            get { return m_Info; }
            // The setter is private, so the info is fixed at construction; null is stored as
            // given.
            private set { m_Info = value; }
        }

        #endregion

        public override string ToString()
        {
            // Falls back to the literal text "null" so that formatting an event without content
            // info does not throw.
            string infoText = "null";
            if (Info != null)
                infoText = Info.ToString();

            return infoText;
        }
    }
}
