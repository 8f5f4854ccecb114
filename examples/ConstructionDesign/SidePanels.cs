using System.Windows.Forms;
using Telbetra.Construction.Design.Forms;
using Telbetra.Construction.Design.Forms.DockablePanel;
using Telbetra.UI.Interop;

namespace Telbetra.Examples.ConstructionDesign
{
    /// <summary>
    /// The eleven side panels of the construction program, each joined to the front end's dock pane.
    /// </summary>
    public class SidePanels : IDockablePanel, INativeUserInterface
    {
        private readonly Control m_Pane;
        private readonly IPanel[] m_Panels;

        public SidePanels(Control pane)
        {
            m_Pane = pane;
            Uebersicht = new PanelUebersicht();
            Entwurf = new PanelEntwurf();
            Bemassung = new PanelBemassung();
            Beschlag = new PanelBeschlag();
            Fluegel = new PanelFluegel();
            Rahmen = new PanelRahmen();
            Sprossen = new PanelSprossen();
            Fuellungen = new PanelFuellungen();
            Anbaute = new PanelAnbaute();
            Handelstyp = new PanelHandelstyp();
            Konstruktionsbezug = new PanelKonstruktionsbezug();
            // In the order of the tabs 0 to 10.
            m_Panels = new IPanel[] { Uebersicht, Entwurf, Bemassung, Beschlag, Fluegel, Rahmen, Sprossen, Fuellungen, Anbaute, Handelstyp, Konstruktionsbezug };
            foreach (IPanel panel in m_Panels)
            {
                panel.Create(this);
            }
        }

        public PanelUebersicht Uebersicht { get; private set; }
        public PanelEntwurf Entwurf { get; private set; }
        public PanelBemassung Bemassung { get; private set; }
        public PanelBeschlag Beschlag { get; private set; }
        public PanelFluegel Fluegel { get; private set; }
        public PanelRahmen Rahmen { get; private set; }
        public PanelSprossen Sprossen { get; private set; }
        public PanelFuellungen Fuellungen { get; private set; }
        public PanelAnbaute Anbaute { get; private set; }
        public PanelHandelstyp Handelstyp { get; private set; }
        public PanelKonstruktionsbezug Konstruktionsbezug { get; private set; }

        public Control PanelContainer
        {
            get { return m_Pane; }
        }

        /// <summary>
        /// The side panel of tab <paramref name="index"/>; the CAD and 3D tabs have none.
        /// </summary>
        public IPanel GetPanel(int index)
        {
            return index >= 0 && index < m_Panels.Length ? m_Panels[index] : null;
        }
    }
}
