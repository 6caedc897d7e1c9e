/*
 * Numeric box for doubles: in whole-number mode each up or down step moves by exactly one and
 * truncates, otherwise it scales by ten percent rounded to six decimals, and every stepped result
 * is clamped at zero or above.
 */
using Gu.Wpf.NumericInput;
using System;

namespace MeldeNor.SnifferTests.Ui
{
    public class DoubleEditor : DoubleBox
    {
        #region Properties

        public bool WholeNumberMode { get; set; }

        #endregion

        #region Event Handlers

        protected override void Increase(object parameter)
        {
            // A null Value fails this type check, so the step does nothing until a number is
            // present.
            if (Value is double)
            {
                var value = WholeNumberMode ? Math.Truncate((double)Value + 1) : Math.Round(((double)Value) * 1.1, 6);
                Value = Math.Min(double.MaxValue, Math.Max(0, value));
            }


        }

        protected override void Decrease(object parameter)
        {
            if (Value is double)
            {
                // With 0.5 in whole-number mode, 0.5 - 1 = -0.5 truncates toward zero and the
                // clamp keeps the result at zero.
                var value = WholeNumberMode ? Math.Truncate((double)Value - 1) : Math.Round(((double)Value) * 0.9, 6);
                Value = Math.Min(double.MaxValue, Math.Max(0, value));
            }

        }

        #endregion
    }
}
