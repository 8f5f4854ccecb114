/*
 * Singleton proxy that forwards every IDockablePanel member to a wrapped IDockablePanel subject.
 * The static constructor installs New as the factory of the Singleton base, so the single instance
 * is built from the first factory argument, which must be an IDockablePanel. Each panel property
 * and GetPanel reads through to the subject at call time, so the proxy keeps no panel state of its
 * own.
 */
using System;
using Telbetra.Framework;

using Telbetra.UI.Interop;

namespace Telbetra.Construction.Design.Forms.DockablePanel
{
    public class DockablePanelProxy : Singleton<DockablePanelProxy>, IDockablePanel
    {
        static DockablePanelProxy()
        {
            Factory = New;
        }

        /// <summary>
        /// A null args array yields null. Otherwise args[0] is cast, so an empty array throws
        /// IndexOutOfRangeException, a wrong type throws InvalidCastException, and a null element
        /// throws ArgumentNullException from the Subject setter.
        /// </summary>
        private static DockablePanelProxy New(params object[] args)
        {
            if (args != null)
            {
                return new DockablePanelProxy((IDockablePanel)args[0]);
            }

            return null;
        }

        /// <summary>
        /// Private, so instances can only come from New through the singleton factory.
        /// </summary>
        private DockablePanelProxy(IDockablePanel subject)
        {
            Subject = subject;
        }

        IDockablePanel m_Subject;
        private IDockablePanel Subject
        {
            get
            {
                return m_Subject;
            }

            // The subject is assigned once in the constructor and can never be null, so the
            // forwarding members need no null check.
            set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }

                m_Subject = value;
            }
        }

        #region IDockablePanel Members

        public PanelUebersicht Uebersicht
        {
            get { return Subject.Uebersicht; }
        }

        public PanelEntwurf Entwurf
        {
            get { return Subject.Entwurf; }
        }

        public PanelBemassung Bemassung
        {
            get { return Subject.Bemassung; }
        }

        public PanelBeschlag Beschlag
        {
            get { return Subject.Beschlag; }
        }

        public PanelFluegel Fluegel
        {
            get { return Subject.Fluegel; }
        }

        public PanelRahmen Rahmen
        {
            get { return Subject.Rahmen; }
        }

        public PanelSprossen Sprossen
        {
            get { return Subject.Sprossen; }
        }

        public PanelFuellungen Fuellungen
        {
            get { return Subject.Fuellungen; }
        }

        public PanelAnbaute Anbaute
        {
            get { return Subject.Anbaute; }
        }

        public PanelHandelstyp Handelstyp
        {
            get { return Subject.Handelstyp; }
        }

        public PanelKonstruktionsbezug Konstruktionsbezug
        {
            get { return Subject.Konstruktionsbezug; }
        }

        public IPanel GetPanel(int index)
        {
            return Subject.GetPanel(index); 
        }
        #endregion 
    }
}
