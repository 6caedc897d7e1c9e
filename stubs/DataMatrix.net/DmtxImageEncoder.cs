// Stand-in for DataMatrix.net (not served by the registry): the Data Matrix drawing that
// 002_TorveTro's BeltadorBarcode_DataMatrix calls (DmtxImageEncoder.EncodeImage with its options),
// handed on to ZXing.Net's Data Matrix encoder.
using System.Collections.Generic;
using System.Drawing;
using ZXing;
using ZXing.Common;
using ZXing.Datamatrix;
using ZXing.Datamatrix.Encoder;

namespace DataMatrix.net
{
    public static class DmtxConstants
    {
        /// <summary>The encodation schemes, numbered as ZXing's Encodation constants.</summary>
        public enum DmtxScheme
        {
            DmtxSchemeAscii = Encodation.ASCII,
            DmtxSchemeC40 = Encodation.C40,
            DmtxSchemeText = Encodation.TEXT,
            DmtxSchemeX12 = Encodation.X12,
            DmtxSchemeEdifact = Encodation.EDIFACT,
            DmtxSchemeBase256 = Encodation.BASE256
        }
    }

    public class DmtxImageEncoderOptions
    {
        public DmtxConstants.DmtxScheme Scheme { get; set; } = DmtxConstants.DmtxScheme.DmtxSchemeAscii;
        /// <summary>Pixels per module.</summary>
        public int ModuleSize { get; set; } = 5;
        /// <summary>Quiet zone on each side, in modules.</summary>
        public int MarginSize { get; set; } = 10;
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.White;
    }

    public class DmtxImageEncoder
    {
        public Bitmap EncodeImage(string val, DmtxImageEncoderOptions options)
        {
            var hints = new Dictionary<EncodeHintType, object>
            {
                { EncodeHintType.DATA_MATRIX_DEFAULT_ENCODATION, (int)options.Scheme },
                { EncodeHintType.DATA_MATRIX_SHAPE, SymbolShapeHint.FORCE_SQUARE },
                { EncodeHintType.MARGIN, 0 }
            };
            // Width and height 0: one output cell per module, drawn below at ModuleSize.
            BitMatrix modules = new DataMatrixWriter().encode(val, BarcodeFormat.DATA_MATRIX, 0, 0, hints);

            int size = options.ModuleSize;
            int margin = options.MarginSize * size;
            var bmp = new Bitmap(modules.Width * size + 2 * margin, modules.Height * size + 2 * margin);
            using (Graphics g = Graphics.FromImage(bmp))
            using (var fore = new SolidBrush(options.ForeColor))
            {
                g.Clear(options.BackColor);
                for (int y = 0; y < modules.Height; y++)
                    for (int x = 0; x < modules.Width; x++)
                        if (modules[x, y])
                            g.FillRectangle(fore, margin + x * size, margin + y * size, size, size);
            }
            return bmp;
        }
    }
}
