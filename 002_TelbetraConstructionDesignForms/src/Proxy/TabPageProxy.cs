/*
 * Wraps one TabPageData and forwards the page's state to the design panel, which addresses the
 * page as a category by the data's Index. Enabled and IsSelectable are stored separately but both
 * reported through DoEnableCategory, so the panel gets whichever was set last. Select asks the
 * panel to select the category only when both flags are true. With doCheckDoEnter, Select then
 * runs DoEnter unless DoEnter has run since the flag was reset. DoEnter marks itself done, lets
 * the data react through OnEnter and raises Enter.
 */
using System;
using Telbetra.Framework.UI.Commands;
using Microsoft.VisualBasic;

namespace Telbetra.Construction.Design.Forms.Proxy
{
    public class TabPageProxy : IDisposable
    {
        #region Ereignismethoden
        public event System.EventHandler<System.EventArgs> Enter;

        public event System.EventHandler<System.Windows.Forms.KeyEventArgs> KeyUp;

        #endregion Ereignismethoden


        #region Konstruktoren
        public TabPageProxy(TabPageData data)
        {
            // The Data setter throws ArgumentNullException on null, so a page can't be built
            // without data.
            Data = data;
            // These two sets call the design panel at once, so the panel must exist when a page is
            // constructed.
            Enabled = true;
            IsSelectable = true;
        }

        public void Dispose()
        {
            // Disposing the page disposes the wrapped data as well.
            m_Data.Dispose();
        }

        #endregion Konstruktoren




        #region Properties

        /// <summary>
        /// The page index comes from its data, which is what the panel calls expect as the category
        /// number.
        /// </summary>
        public int Index
        {
            get { return Data.Index; }
        }

        public TabPageData Data
        {
            get { return m_Data; }
            private set
            {
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                m_Data = value;
            }
        }

        /// <summary>
        /// Liefert oder setzt den Aktiviert-Status des Tabs.
        /// </summary>
        /// <value>The enabled.</value>
        public bool Enabled
        {
            get { return m_Enabled; }

            set
            {
                m_Enabled = value;
                // The local flag changes before the panel call, so it is already updated if that
                // call throws.
                DesignPanel.Instance.DoEnableCategory(Index, m_Enabled);
            }
        }

        public bool IsSelectable
        {
            get { return m_IsSelectable; }
            set
            {
                m_IsSelectable = value;
                // This uses the same panel call as Enabled, so setting one flag overrides what the
                // other last reported.
                DesignPanel.Instance.DoEnableCategory(Index, m_IsSelectable);
            }
        }

        public bool TabStop
        {
            // Returns false when there is no data; the setter quietly does nothing in that case.
            get { return m_Data != null && m_Data.TabStop; }
            set
            {
                if (m_Data != null)
                {
                    m_Data.TabStop = value;
                }
            }
        }

        public new void Focus()
        {
            if (m_Data != null)
            {
                // Focus goes to the data, and nothing happens without data.
                m_Data.Focus();
            }
        }


        #endregion


        #region Public Function



        public void Select(bool doCheckDoEnter = false)
        {
            if (doCheckDoEnter)
            {
                // Clearing the flag lets the check below tell whether DoEnter ran while the
                // category was being selected.
                m_bDoEnterDone = false;
            }

            // Both flags must be true, or the panel is not asked to select the category.
            if (m_IsSelectable && m_Enabled)
            {
                DesignPanel.Instance.DoSelectCategory(Index);
            }

            // The enter steps run here only if nothing has run them since the reset, so one Select
            // call runs them at most once.
            if (doCheckDoEnter && !m_bDoEnterDone)
            {
                DoEnter();
            }
        }

        public void DoEnter()
        {
            // The flag is set before the handlers run, so a Select(true) in progress sees the
            // enter as done.
            m_bDoEnterDone = true;
            if (m_Data != null)
            {
                m_Data.OnEnter();
            }
            // Enter is raised without a null check, so it needs a subscriber before DoEnter is
            // called.
            Enter(this, new System.EventArgs());
        }

        #endregion Public Function




        #region Fields
        /// <summary>
        /// The m_ data
        /// </summary>
        TabPageData m_Data;
        bool m_Enabled;
        bool m_IsSelectable;
        /// <summary>
        /// Only Select and DoEnter touch this flag.
        /// </summary>
        bool m_bDoEnterDone = false;
        #endregion

        private void AvoidCompilerWarnings()
        {
            if (this.KeyUp != null)
            {
                // Never done
            }
        }
    }
}
