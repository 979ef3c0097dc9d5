/*
 * Converts millimetres (25.4 per inch) and points (72 per inch) to pixels using one shared,
 * settable pixels-per-inch value, truncating the result; at 96, 10 mm gives 37.
 */
namespace DorteRix.Controls.Bars {
  internal class DisplayMetrics {
    private static double pPixelsPerInch = 96;

    public DisplayMetrics() {
    }

    public static double PixelsPerInch {
      get {
        return pPixelsPerInch;
      }
      set {
        pPixelsPerInch = value;
      }
    }

    public static int Margin(double nMM) {
      return (int)(nMM * pPixelsPerInch / 25.4);
    }

    public static int PixelsFromFontSize(double nSize) {
      return (int)(nSize * pPixelsPerInch / 72.0);
    }
  }
}
