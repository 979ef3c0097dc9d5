/*
 * Step counts and per-step tables for task bar animations. Both collapse tables hold 15 entries,
 * matching NumberOfCollapseSteps, and the opacities rise to a full alpha of 255.
 */
namespace DorteRix.Controls.Bars
{
    internal class TaskBarConstants
    {
        public const int NumberOfHotTrackAnimationSteps = 18;
        public static int[] CollapseOpacities = new int[] { 0, 14, 27, 40, 53, 66, 79, 92, 105, 130, 155, 180, 205, 230, 255 };
        public static float[] CollapseHeights = new float[] { 0, 0.2f, 0.4f, 0.5f, 0.6f, 0.7f, 0.8f, 0.9f, 1, 1, 1, 1, 1, 1, 1 };
        public const int NumberOfCollapseSteps = 15;
    }
}
