/*
 * Declares DoCommand, taking an int id, name and check state, plus an UpdateCommand event.
 */
using System;

namespace Telbetra.Construction.Design.Forms.Command
{
    public interface ICommandHandler
    {
        event EventHandler<UpdateCommandEventArgs> UpdateCommand;

        void DoCommand(int id, string name, bool checkable, bool isChecked);
    }
}
