using System;

namespace Telbetra.Construction.Design.Forms.StatusBar
{
    /// <summary>
    /// Diese Schnittstelle ist für die Implementierungen der Funktionalität für die Statusbar zuständig
    /// </summary>
    public interface IStatusBarHandler
    {
        /// <summary>
        /// The handler raises these events so the front end updates text, image, screen number and
        /// tooltip separately.
        /// </summary>
        event EventHandler<UpdateStatusBarTextEventArgs> UpdateStatusBarText;
        event EventHandler<UpdateStatusBarImageEventArgs> UpdateStatusBarImage;
        event EventHandler<UpdateStatusBarBildschirmNrEventArgs> UpdateStatusBarBildschirmNr;
        event EventHandler<UpdateStatusBarTooltipEventArgs> UpdateStatusBarTooltip;
    }
}
