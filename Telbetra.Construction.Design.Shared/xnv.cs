// Stand-in for the old sketch format "xnv" of the K3Tec 3D/CAD engine: the engine is not rebuilt, so no blob
// is recognised as xnv (Telbetra.Framework.IO.Utilities.GetFileType) and its header is not read.
using Telbetra.Framework.IO;

namespace Telbetra.Construction.Design.Shared
{
    /// <summary>
    /// Header of an old K3Tec sketch.
    /// </summary>
    public class xnv
    {
        /// <summary>
        /// 1 when the sketch was drawn dependent on the coordinate system.
        /// </summary>
        public int iWindowMode_QAS;

        /// <summary>
        /// Reads the header from the stream.
        /// </summary>
        public void Serialize(ArchiveStream stream)
        {
        }
    }
}
