using System.Windows.Forms;

namespace Telbetra.Construction.Design.Forms
{
    /// <summary>
    /// VB6 helpers the forms use: twips (1/1440 inch) and pixels at 96 dpi, and the validation of the focused control.
    /// </summary>
    public static class VB6
    {
        private const double TwipsPerPixel = 15d;

        public static double TwipsToPixelsX(double twips)
        {
            return twips / TwipsPerPixel;
        }

        public static double TwipsToPixelsY(double twips)
        {
            return twips / TwipsPerPixel;
        }

        public static double PixelsToTwipsX(double pixels)
        {
            return pixels * TwipsPerPixel;
        }

        /// <summary>
        /// Runs the Validating/Validated events of the focused control of the container.
        /// </summary>
        public static void ValidateControls(ContainerControl container)
        {
            container.Validate();
        }
    }
}
