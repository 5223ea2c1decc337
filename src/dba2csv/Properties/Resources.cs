using System.Globalization;
using System.Resources;

namespace dba2csv.Properties;

/// <summary>
/// The program's resources in Properties/Resources.resx.
/// </summary>
internal static class Resources
{
    private static ResourceManager resourceManager;

    internal static ResourceManager ResourceManager =>
        resourceManager ??= new ResourceManager("dba2csv.Properties.Resources", typeof(Resources).Assembly);

    internal static CultureInfo Culture { get; set; }

    /// <summary>
    /// The background of Form1, its menu strip and its panel: a blank white placeholder.
    /// </summary>
    internal static System.Drawing.Bitmap blanco => (System.Drawing.Bitmap)ResourceManager.GetObject(nameof(blanco), Culture);
}
