using System;

namespace Telbetra.Construction.Design.Forms.Ribbon
{
    /// <summary>
    /// Diese Schnittstelle ist für die Implementierungen der Funktionalität für Ribbon & G_erte zuständig
    /// </summary>
    public interface IRibbonHandler
    {
        /// <summary>
        /// The handler raises these events so that the ribbon front end can select, enable or
        /// rename categories.
        /// </summary>
        event EventHandler<SelectCategoryEventArgs> SelectCategory;
        event EventHandler<EnableCategoryEventArgs> EnableCategory;
        event EventHandler<SetCategoryNameEventArgs> SetCategoryName;
        event EventHandler<EventArgs> QATChanged;

        /// <summary>
        /// Raises QATChanged after the quick access toolbar has changed.
        /// </summary>
        void OnQATChanged();
    }
}
