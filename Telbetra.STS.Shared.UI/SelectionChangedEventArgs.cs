using System;

namespace Telbetra.STS.Shared.UI
{
    /// <summary>
    /// Carries the previous and the new selection of a selection change.
    /// </summary>
    /// <typeparam name="T">Type of the selected item.</typeparam>
    public class SelectionChangedEventArgs<T> : EventArgs
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="SelectionChangedEventArgs{T}"/> class.
        /// </summary>
        /// <param name="oldSelection">The item selected before the change.</param>
        /// <param name="newSelection">The item selected after the change.</param>
        public SelectionChangedEventArgs(T oldSelection, T newSelection)
        {
            OldSelection = oldSelection;
            NewSelection = newSelection;
        }

        /// <summary>
        /// Gets the item selected before the change.
        /// </summary>
        public T OldSelection { get; private set; }

        /// <summary>
        /// Gets the item selected after the change.
        /// </summary>
        public T NewSelection { get; private set; }
    }
}
