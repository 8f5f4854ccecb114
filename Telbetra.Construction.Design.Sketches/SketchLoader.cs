using System;

namespace Telbetra.Construction.Design.Sketches
{
    /// <summary>
    /// Loads the CAD sketches of the current position and tells when they are there.
    /// </summary>
    public class SketchLoader
    {
        /// <summary>
        /// Raised when the sketches are loaded; the arguments hold them.
        /// </summary>
        public event EventHandler<SketchLoadCompletedEventArgs> LoadCompleted;
    }

    public class SketchLoadCompletedEventArgs : EventArgs
    {
        public SketchLoadCompletedEventArgs(Sketch[] result)
        {
            this.Result = result;
        }

        /// <summary>
        /// The loaded sketches.
        /// </summary>
        public Sketch[] Result { get; private set; }
    }
}
