// Stand-in for Zen.Barcode (not served by the registry): the linear symbologies, drawn from a
// module pattern (true = bar) that ZXing.Net or LinearPatterns encodes.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace Zen.Barcode
{
    public class LinearBarcodeDraw : BarcodeDraw
    {
        private const int QuietZoneModules = 10;
        private readonly Func<string, bool[]> encode;

        public LinearBarcodeDraw(Func<string, bool[]> encode)
        {
            this.encode = encode;
        }

        public override Image Draw(string text, int maxBarHeight, int scale)
        {
            bool[] modules = encode(text);
            var bmp = new Bitmap((modules.Length + 2 * QuietZoneModules) * scale, maxBarHeight);
            using (Graphics g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                for (int i = 0; i < modules.Length; i++)
                    if (modules[i])
                        g.FillRectangle(Brushes.Black, (QuietZoneModules + i) * scale, 0, scale, maxBarHeight);
            }
            return bmp;
        }
    }

    /// <summary>Code 11 and Code 2 of 5 (standard), which ZXing.Net does not write; wide elements are three modules.</summary>
    public static class LinearPatterns
    {
        private const int Wide = 3;

        // Five elements per character, bar first, 'w' wide and 'n' narrow; '*' is start/stop.
        private static readonly Dictionary<char, string> code11 = new Dictionary<char, string>
        {
            { '0', "nnnnw" }, { '1', "wnnnw" }, { '2', "nwnnw" }, { '3', "wwnnn" }, { '4', "nnwnw" },
            { '5', "wnwnn" }, { '6', "nwwnn" }, { '7', "nnnww" }, { '8', "wnnwn" }, { '9', "wnnnn" },
            { '-', "nnwnn" }, { '*', "nnwwn" }
        };

        // Five bars per digit, two of them wide; the spaces between bars are narrow.
        private static readonly string[] code25Digits =
        {
            "nnwwn", "wnnnw", "nwnnw", "wwnnn", "nnwnw", "wnwnn", "nwwnn", "nnnww", "wnnwn", "nwnwn"
        };

        public static bool[] Code11(string text)
        {
            var elements = new List<char>();
            foreach (char c in "*" + text + "*")
            {
                if (!code11.TryGetValue(c, out string pattern))
                    throw new ArgumentException("Code 11 cannot encode '" + c + "'.");
                if (elements.Count > 0) elements.Add('n');
                elements.AddRange(pattern);
            }
            return ToModules(elements);
        }

        public static bool[] Code25Standard(string text)
        {
            // Bars only carry data: start and stop are three bars each, every bar followed by a narrow space.
            var bars = new List<char>("wwn");
            foreach (char c in text)
            {
                if (c < '0' || c > '9')
                    throw new ArgumentException("Code 2 of 5 encodes digits only.");
                bars.AddRange(code25Digits[c - '0']);
            }
            bars.AddRange("wnw");
            var elements = new List<char>();
            foreach (char bar in bars)
            {
                if (elements.Count > 0) elements.Add('n');
                elements.Add(bar);
            }
            return ToModules(elements);
        }

        /// <summary>The text with Code 11's C check character, and the K one too from 10 characters on.</summary>
        public static string WithCode11Check(string text)
        {
            string withC = text + Code11Check(text, 10);
            return text.Length >= 10 ? withC + Code11Check(withC, 9) : withC;
        }

        // Weighted sum mod 11, the weights 1..maxWeight counted from the right; '-' stands for 10.
        private static char Code11Check(string text, int maxWeight)
        {
            int sum = 0;
            for (int i = 0; i < text.Length; i++)
            {
                char c = text[text.Length - 1 - i];
                sum += (c == '-' ? 10 : c - '0') * (i % maxWeight + 1);
            }
            int check = sum % 11;
            return check == 10 ? '-' : (char)('0' + check);
        }

        /// <summary>The mod 10 check digit, weights 3 and 1 from the rightmost digit.</summary>
        public static char Mod10Check(string digits)
        {
            int sum = 0;
            for (int i = 0; i < digits.Length; i++)
                sum += (digits[digits.Length - 1 - i] - '0') * (i % 2 == 0 ? 3 : 1);
            return (char)('0' + (10 - sum % 10) % 10);
        }

        /// <summary>Alternating bar and space elements, starting with a bar.</summary>
        private static bool[] ToModules(List<char> elements)
        {
            var modules = new List<bool>();
            bool bar = true;
            foreach (char e in elements)
            {
                for (int i = 0; i < (e == 'w' ? Wide : 1); i++) modules.Add(bar);
                bar = !bar;
            }
            return modules.ToArray();
        }
    }
}
