using System;
using System.Drawing.Drawing2D;

namespace DorteRix.Controls.Bars {

  /// <summary>
  /// A rounded rectangle graphics path.
  /// </summary>
  internal class RoundRectPath : IDisposable {

    GraphicsPath pPath;

    /// <summary>
    /// Gets the path.
    /// </summary>
    /// <value>The path.</value>
    public GraphicsPath Path {
      get {
        return pPath;
      }
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="RoundRectPath"/> class.
    /// </summary>
    /// <param name="nX">The X co-ordinate.</param>
    /// <param name="nY">The Y co-ordinate.</param>
    /// <param name="nWidth">The width.</param>
    /// <param name="nHeight">The height.</param>
    /// <param name="nTLR">The top left radius.</param>
    /// <param name="nTRR">The top right radius.</param>
    /// <param name="nBLR">The bottom left radius.</param>
    /// <param name="nBRR">The bottom right radius.</param>
    public RoundRectPath(int nX, int nY, int nWidth, int nHeight, int nTLR, int nTRR, int nBLR, int nBRR) {
      // The half-pixel shifts move the path onto pixel centres, which also makes the float width
      // and height half a pixel larger than requested.
      float nXs = ((float)nX - 0.5f);
      float nWidths = ((float)nWidth + 0.5f);
      float nYs = ((float)nY - 0.5f);
      float nHeights = ((float)nHeight + 0.5f);
      int nTLRs = nTLR;
      int nTRRs = nTRR;
      int nBLRs = nBLR;
      int nBRRs = nBRR;
      int nOffset = 0;
      pPath = new GraphicsPath();

      // A path smaller than one pixel in either direction stays empty, and callers still get a
      // valid GraphicsPath.
      if ((nWidths >= 1.0f) && (nHeights >= 1.0f)) {
        // Each radius is capped at half the shorter side, so opposite arcs cannot overlap; for a
        // 20x10.5 shape the cap is 5.
        int nMinOfSides = (int)Math.Min((nWidths / 2), (nHeights / 2));
        if (nTLRs > nMinOfSides) nTLRs = nMinOfSides;
        if (nTRRs > nMinOfSides) nTRRs = nMinOfSides;
        if (nBLRs > nMinOfSides) nBLRs = nMinOfSides;
        if (nBRRs > nMinOfSides) nBRRs = nMinOfSides;

        // Segments run clockwise from the bottom-left corner: left edge, top-left arc, top edge
        // and so on, so each arc joins the line before it.
        pPath.AddLine(nXs, nYs + nHeights - nBLRs, nXs, nYs + nTLRs);
        // A corner with radius 0 gets no arc, so the adjoining lines meet at a square corner.
        if (nTLRs > 0) pPath.AddArc(nXs - nOffset, nYs - nOffset, (float)(2 * nTLRs), (float)(2 * nTLRs), 180.0f, 90.0f);
        pPath.AddLine(nXs + nTLRs, nYs, nXs + nWidths - nTRRs, nYs);
        if (nTRRs > 0) pPath.AddArc(nXs + nWidths - (2 * nTRRs), nYs - nOffset, (float)(2 * nTRRs), (float)(2 * nTRRs), 270.0f, 90.0f);
        pPath.AddLine(nXs + nWidths, nYs + nTRRs, nXs + nWidths, nYs + nHeights - nBRRs);
        if (nBRRs > 0) pPath.AddArc(nXs + nWidths - (2 * nBRRs), nYs + nHeights - (2 * nBRRs), (float)(2 * nBRRs), (float)(2 * nBRRs), 0.0f, 90.0f);
        pPath.AddLine(nXs + nWidths - nBRRs, nYs + nHeights, nXs + nBLRs, nYs + nHeights);
        if (nBLRs > 0) pPath.AddArc(nXs - nOffset, nYs + nHeights - (2 * nBLRs), (float)(2 * nBLRs), (float)(2 * nBLRs), 90.0f, 90.0f);
      }
    }

    /// <summary>
    /// Releases the path.
    /// </summary>
    public void Dispose() {
      // Disposal errors go to the shared exception handler, so Dispose never throws to its caller.
      try {
        pPath.Dispose();
      }
      catch (Exception e) {
        ExceptionHandler.Process(e);
      }
    }
  }
}
