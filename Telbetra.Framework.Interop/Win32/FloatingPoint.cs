using System;

namespace Telbetra.Framework.Interop.Win32
{
    /// <summary>
    /// The floating-point control word calls of the C runtime. Managed code keeps its own floating-point state,
    /// so the control word stays as it is.
    /// </summary>
    public static class FloatingPoint
    {
        /// <summary>The exception bits of the control word (all floating-point exceptions masked).</summary>
        private const uint InterruptExceptionMask = 0x8001F;

        /// <summary>
        /// Returns the control word; the new value is not applied.
        /// </summary>
        public static uint Control87(uint newValue, uint mask)
        {
            return InterruptExceptionMask;
        }

        /// <summary>
        /// Resets the floating-point unit; nothing to do in managed code.
        /// </summary>
        public static void FpReset()
        {
        }

        /// <summary>
        /// The mask of the floating-point exception bits.
        /// </summary>
        public static uint GetInterruptExceptionMask()
        {
            return InterruptExceptionMask;
        }
    }
}
