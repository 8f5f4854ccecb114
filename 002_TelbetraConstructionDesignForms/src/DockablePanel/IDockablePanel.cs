/*
 * Gives typed access to eleven panels through properties, and untyped access through GetPanel,
 * which returns a panel as IPanel for an int index.
 */
using Telbetra.UI.Interop;

namespace Telbetra.Construction.Design.Forms.DockablePanel
{
    public interface IDockablePanel
    {
        PanelUebersicht Uebersicht { get; }
        PanelEntwurf    Entwurf    { get; }
        PanelBemassung  Bemassung  { get; }
        PanelBeschlag   Beschlag   { get; }
        PanelFluegel    Fluegel    { get; }
        PanelRahmen     Rahmen     { get; }
        PanelSprossen   Sprossen   { get; }
        PanelFuellungen Fuellungen { get; }
        PanelAnbaute    Anbaute    { get; }
        PanelHandelstyp Handelstyp { get; }
        PanelKonstruktionsbezug Konstruktionsbezug { get; }

        IPanel GetPanel(int index);
    }
}
