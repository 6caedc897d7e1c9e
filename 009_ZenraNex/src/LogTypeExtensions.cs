/*
 * Maps log levels to display colours: four levels get fixed colours, and any other value gets
 * white.
 */
using System.Drawing;
using AlveZa;

namespace ZenraNex
{
    internal static class LogTypeExtensions
    {
        public static Color ToColor(this LogLevel logType)
        {
            switch (logType)
            {
                case LogLevel.System:
                    // Alpha 255 is fully opaque; the other three arguments are red, green and
                    // blue.
                    return Color.FromArgb(255, 52, 152, 219);
                case LogLevel.Announcement:
                    return Color.FromArgb(255, 155, 89, 182);
                case LogLevel.Warning:
                    return Color.FromArgb(255, 243, 156, 18);
                case LogLevel.Error:
                    return Color.FromArgb(255, 231, 76, 60);
                // Covers any other member and any undefined value cast to the enum.
                default:
                    return Color.White;
            }
        }
    }
}
