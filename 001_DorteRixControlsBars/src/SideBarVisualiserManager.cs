/*
 * Creates a new side bar visualiser for a SideBarStyle, returning a fresh instance on each call.
 */
namespace DorteRix.Controls.Bars {
  internal class SideBarVisualiserManager {
    public static ISideBarVisualiser CreateSideBarVisualiser(SideBarStyle style) {
      ISideBarVisualiser visualiser = null;
      switch(style) {
      case SideBarStyle.Flat:
        visualiser = new SideBarVisualiserFlat();
        break;
      case SideBarStyle.Office2003:
        visualiser = new SideBarVisualiserOffice2003();
        break;
      case SideBarStyle.Office2007:
        visualiser = new SideBarVisualiserOffice2007();
        break;
      case SideBarStyle.Mac:
        visualiser = new SideBarVisualiserMac();
        break;
      case SideBarStyle.Modern:
        visualiser = new SideBarVisualiserModern();
        break;
      case SideBarStyle.Vista:
        visualiser = new SideBarVisualiserVista();
        break;
      }
      // A style value not matched by the switch leaves the result null.
      return visualiser;
    }
  }
}
