using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Telbetra.Construction.Design.Shared.VB6
{
    /// <summary>
    /// A VB6-style control array: controls joined under one name and reached by index.
    /// </summary>
    /// <typeparam name="T">The control type of the elements.</typeparam>
    public abstract class ControlArray<T> : Component, ISupportInitialize where T : Control
    {
        private readonly SortedDictionary<short, T> m_Controls = new SortedDictionary<short, T>();

        protected ControlArray(IContainer container)
        {
            if (container != null)
            {
                container.Add(this);
            }
        }

        /// <summary>
        /// The element of the given index.
        /// </summary>
        public T this[int index]
        {
            get { return m_Controls[(short)index]; }
        }

        /// <summary>
        /// Number of elements.
        /// </summary>
        public int Count
        {
            get { return m_Controls.Count; }
        }

        /// <summary>
        /// Puts the control into the array under the index.
        /// </summary>
        public void SetIndex(T control, short index)
        {
            m_Controls[index] = control;
            HookUpControl(control);
        }

        /// <summary>
        /// The index of the control; -1 when it is not in the array.
        /// </summary>
        public short GetIndex(T control)
        {
            foreach (KeyValuePair<short, T> pair in m_Controls)
            {
                if (pair.Value == control)
                {
                    return pair.Key;
                }
            }
            return -1;
        }

        /// <summary>
        /// Joins the element's events to the array's events.
        /// </summary>
        protected virtual void HookUpControl(T control)
        {
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }

    public class CheckBoxArray : ControlArray<CheckBox>
    {
        public CheckBoxArray(IContainer container)
            : base(container)
        {
        }

        /// <summary>
        /// Raised with the element as sender when the check state of one element changes.
        /// </summary>
        public event EventHandler CheckStateChanged;

        protected override void HookUpControl(CheckBox control)
        {
            control.CheckStateChanged += (sender, e) => CheckStateChanged?.Invoke(sender, e);
        }
    }

    public class RadioButtonArray : ControlArray<RadioButton>
    {
        public RadioButtonArray(IContainer container)
            : base(container)
        {
        }

        /// <summary>
        /// Raised with the element as sender when one element is checked or unchecked.
        /// </summary>
        public event EventHandler CheckedChanged;

        protected override void HookUpControl(RadioButton control)
        {
            control.CheckedChanged += (sender, e) => CheckedChanged?.Invoke(sender, e);
        }
    }

    public class ButtonArray : ControlArray<Button>
    {
        public ButtonArray(IContainer container)
            : base(container)
        {
        }
    }

    public class PictureBoxArray : ControlArray<PictureBox>
    {
        public PictureBoxArray(IContainer container)
            : base(container)
        {
        }
    }
}
