using System;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// Brackets many updates of the front end's command states: begins them when made, finishes them when disposed.
    /// </summary>
    public sealed class MultipleGuiUpdates : IDisposable
    {
        public MultipleGuiUpdates()
        {
            DesignPanel.Instance.BeginMultipleGuiElementUpdates();
        }

        public void Dispose()
        {
            DesignPanel.Instance.FinishMultipleGuiElementUpdates();
        }
    }
}
