using System.Globalization;
using System.Resources;

namespace ARC.Properties
{
    /// <summary>
    /// Strongly typed access to ArcResources.resx.
    /// </summary>
    internal static class ArcResources
    {
        static ResourceManager resourceMan;

        internal static ResourceManager ResourceManager =>
            resourceMan ?? (resourceMan = new ResourceManager("ARC.Properties.ArcResources", typeof(ArcResources).Assembly));

        internal static CultureInfo Culture { get; set; }

        internal static string appDefaultStateString => ResourceManager.GetString("appDefaultStateString", Culture);
        internal static string appDefaultDetails => ResourceManager.GetString("appDefaultDetails", Culture);
        internal static string appIdleString => ResourceManager.GetString("appIdleString", Culture);
        internal static string appWorkingOnString => ResourceManager.GetString("appWorkingOnString", Culture);
    }
}
