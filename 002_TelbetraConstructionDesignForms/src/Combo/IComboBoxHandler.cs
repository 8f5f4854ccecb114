/*
 * Combo box contract: three events push add, remove and select changes, and DoSelChanged reports a
 * selection back.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Combo
{
    public interface IComboBoxHandler
    {
		event EventHandler<AddTextEventArgs> AddText;
		event EventHandler<RemoveTextEventArgs> RemoveText;
		event EventHandler<SetSelectedEventArgs> SetCurSel;
		void DoSelChanged(int cmdID, int idx);
    }
}
