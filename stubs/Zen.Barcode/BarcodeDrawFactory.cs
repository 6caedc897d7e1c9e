// Stand-in for Zen.Barcode (not served by the registry): the QR drawing that 024_AlveZa's
// GlobalDiagnostics calls (BarcodeDrawFactory.CodeQr.Draw), handed on to QRCoder, and the linear
// drawers that 002_TorveTro's BeltadorBarcodeFactory calls (BarcodeDraw.Draw).
using System.Drawing;
using QRCoder;

namespace Zen.Barcode
{
    public static class BarcodeDrawFactory
    {
        public static CodeQrBarcodeDraw CodeQr { get; } = new CodeQrBarcodeDraw();
        public static BarcodeDraw Code11WithoutChecksum { get; } = new LinearBarcodeDraw(LinearPatterns.Code11);
        public static BarcodeDraw Code25StandardWithoutChecksum { get; } = new LinearBarcodeDraw(LinearPatterns.Code25Standard);
        public static BarcodeDraw Code11WithChecksum { get; } = new LinearBarcodeDraw(t => LinearPatterns.Code11(LinearPatterns.WithCode11Check(t)));
        public static BarcodeDraw Code25StandardWithChecksum { get; } = new LinearBarcodeDraw(t => LinearPatterns.Code25Standard(t + LinearPatterns.Mod10Check(t)));
        public static BarcodeDraw Code93WithChecksum { get; } = new LinearBarcodeDraw(t => new ZXing.OneD.Code93Writer().encode(t));
        public static BarcodeDraw CodeEan8WithChecksum { get; } = new LinearBarcodeDraw(t => new ZXing.OneD.EAN8Writer().encode(t));
        public static BarcodeDraw CodeEan13WithChecksum { get; } = new LinearBarcodeDraw(t => new ZXing.OneD.EAN13Writer().encode(t));
    }

    /// <summary>A drawer for one symbology.</summary>
    public abstract class BarcodeDraw
    {
        /// <summary>Draws text with bars maxBarHeight pixels high and scale pixels per module.</summary>
        public abstract Image Draw(string text, int maxBarHeight, int scale);
    }

    public class CodeQrBarcodeDraw : BarcodeDraw
    {
        /// <summary>Draws text as a QR code, scale pixels per module.</summary>
        public Image Draw(string text, int scale)
        {
            using (var generator = new QRCodeGenerator())
            using (QRCodeData data = generator.CreateQrCode(text, QRCodeGenerator.ECCLevel.M))
            using (var code = new QRCode(data))
            {
                return code.GetGraphic(scale);
            }
        }

        /// <summary>A QR code is square, so the bar height is not used.</summary>
        public override Image Draw(string text, int maxBarHeight, int scale) => Draw(text, scale);
    }
}
