// Stand-in for the native K3Tec 3D/CAD engine (Telbetra.Telbetra3d.Interface): the renderer/CAD system is not rebuilt.
// Commands are remembered but nothing is drawn; the callbacks of the front end are kept; no feature is available.
using System;
using System.Collections.Generic;

namespace Telbetra.Telbetra3d.Interface
{
    /// <summary>
    /// Command link between the front end's command ids and the engine's commands.
    /// </summary>
    public static class Commands
    {
        /// <summary>
        /// Where a connected command is sent.
        /// </summary>
        public enum EnuK3TecIFCmdDestination
        {
            SendToBothCanvasses,
            SendToView,
            eK3TecIFCmdDstDrawing3DCommandSender
        }

        private static readonly Dictionary<int, KeyValuePair<int, EnuK3TecIFCmdDestination>> s_Connections =
            new Dictionary<int, KeyValuePair<int, EnuK3TecIFCmdDestination>>();

        /// <summary>
        /// Links the command id of the front end to the engine command.
        /// </summary>
        public static void Connect(int cmdId, int engineCommand, EnuK3TecIFCmdDestination destination)
        {
            s_Connections[cmdId] = new KeyValuePair<int, EnuK3TecIFCmdDestination>(engineCommand, destination);
        }

        /// <summary>
        /// Runs a connected command; without the engine nothing is drawn. Returns whether the id was connected.
        /// </summary>
        public static bool ExecuteCommand(int cmdId, bool checkable, bool isChecked)
        {
            return s_Connections.ContainsKey(cmdId);
        }
    }

    /// <summary>
    /// Takes the front end's command-update callback; the stand-in sends no updates.
    /// </summary>
    public static class CommandUpdateCallbackSetter
    {
        public static void Set(IntPtr callback, IntPtr optionalPtr)
        {
        }
    }

    /// <summary>
    /// Takes the front end's status-bar text callback; the stand-in sends no texts.
    /// </summary>
    public static class StatusBarTextCallbackSetter
    {
        public static void Set(IntPtr callback, IntPtr optionalPtr)
        {
        }
    }

    /// <summary>
    /// Hands out the engine's text callback; the stand-in has none.
    /// </summary>
    public static class SprachtextCallbackGetter
    {
        public static IntPtr GetCB()
        {
            return IntPtr.Zero;
        }
    }

    /// <summary>
    /// The front end's extension that the engine calls back.
    /// </summary>
    public interface IKUIExtension
    {
    }

    public static class KUIInterface
    {
        public static void SetKUIExtension(IKUIExtension extension)
        {
        }
    }

    /// <summary>
    /// Version/feature gate of the engine: without the engine no feature is available.
    /// </summary>
    public static class CommonFeature
    {
        public static bool IsAvailableForVersion(int major, int minor, int build, bool beta, string feature)
        {
            return false;
        }
    }

    /// <summary>
    /// A drawing element of the engine.
    /// </summary>
    public class ZElement
    {
    }
}
