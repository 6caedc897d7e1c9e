/*
 * Names three ways of measuring screen DPI: effective, angular and raw.
 */
using System.Windows;
using System.Windows.Forms;

namespace MeldeNor.Utilities.Extensions
{
    public enum DpiType
    {
        Effective,
        Angular,
        Raw
    }
}
