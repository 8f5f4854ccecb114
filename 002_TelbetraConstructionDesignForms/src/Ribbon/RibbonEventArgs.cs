/*
 * Defines three event-argument classes for ribbon category actions. Each carries an
 * EnuCommandCategory, and two of them add a value: an enable flag or a name. Every value is fixed
 * by the constructor and exposed through a read-only property, and ToString builds a one-line text
 * from them.
 */
using System;

using Telbetra.Construction.Design.Forms.Command;

namespace Telbetra.Construction.Design.Forms.Ribbon
{
    /// <summary>
    /// Holds a category and whether it should be enabled; neither can change after construction.
    /// </summary>
    public class EnableCategoryEventArgs : System.EventArgs
    {
        private EnuCommandCategory m_Category;
        private bool m_Enable;

        public EnableCategoryEventArgs(EnuCommandCategory category, bool enable)
        {
            m_Category = category;
            m_Enable = enable;
        }
        public EnuCommandCategory Category
        {
            get { return m_Category; }
        }
        public bool Enable
        {
            get { return m_Enable; }
        }

        public override string ToString()
        {
            // Builds "EnableCategory ", then the enum member name, a colon, and "True" or "False".
            return "EnableCategory "+m_Category.ToString() + ":"+m_Enable.ToString();
        }
    }

    /// <summary>
    /// Carries only the category to select.
    /// </summary>
    public class SelectCategoryEventArgs : System.EventArgs
    {
        private EnuCommandCategory m_Category;

        public SelectCategoryEventArgs(EnuCommandCategory category)
        {
            m_Category = category;
        }
        public EnuCommandCategory Category
        {
            get { return m_Category; }
        }
        public override string ToString()
        {
            return "SelectCategory " + m_Category.ToString();
        }
    }
    /// <summary>
    /// Holds a category and a name. The name is not checked, so null is accepted.
    /// </summary>
    public class SetCategoryNameEventArgs : System.EventArgs
    {
        private EnuCommandCategory m_Category;
        private string m_Name;

        public SetCategoryNameEventArgs(EnuCommandCategory category, string name)
        {
            m_Category = category;
            m_Name = name;
        }
        public EnuCommandCategory Category
        {
            get { return m_Category; }
        }
        public string Name
        {
            get { return m_Name; }
        }
        public override string ToString()
        {
            // The text starts with "SetActiveCategory", not the class name. A null name leaves
            // nothing after the colon, because string concatenation treats null as empty.
            return "SetActiveCategory " + m_Category.ToString() +":"+m_Name;
        }
    }
}
