/*
 * Holds one leaf value of an instruction tree as a string, typically "LITERAL::" followed by the
 * text. Reads go through an optional static ParseFunction shared by all instances. When it is set,
 * any stored value containing "::" is passed to it, and the ToString of its result is used
 * instead. GetNumericValue and GetBooleanValue build on that text. GetResult returns the node
 * itself, which ends the recursive evaluation that expression nodes perform.
 */
using System.Linq;
using System;

namespace MibeNix.Instructions
{
    public class ValueNode : InstructionNode
    {
        /// <summary>
        /// Static, so assigning it changes how every ValueNode reads.
        /// </summary>
        public static Func<string, object> ParseFunction { get; set; }

        private string _value;

        public ValueNode()
        {
            Value = "LITERAL::0";
            BackColor = System.Drawing.Color.FromArgb(255, 16, 120, 110);
            ImageKey = "value";
            SelectedImageKey = "value";
        }

        public string RawValue => _value;

        public string Value
        {
            get
            {
                // If ParseFunction throws, the stored text is returned instead of the exception.
                if ((ParseFunction != null) && _value.Contains("::"))
                {
                    try
                    {
                        return ParseFunction(_value).ToString();
                    }
                    catch (Exception)
                    {
                        return _value;
                    }
                }
                else
                {
                    return _value;
                }
            }
            set
            {
                _value = value;
                // Text mirrors the raw, unparsed value.
                Text = _value;
            }
        }

        public decimal GetNumericValue()
        {
            // With ParseFunction set, unparsable text yields -1 rather than an exception.
            if ((ParseFunction != null) && _value.Contains("::"))
            {
                try
                {
                    // Value has already been through ParseFunction.
                    return decimal.Parse(Value);
                }
                catch (Exception)
                {
                    return -1;
                }
            }
            else if (Value.StartsWith("LITERAL::", StringComparison.OrdinalIgnoreCase))
            {
                // Only reached when ParseFunction is null; "LITERAL::12.5" (in any case) gives 12.5,
                // and non-numeric text throws here.
                return decimal.Parse(Value.Substring("LITERAL::".Length));
            }
            else
            {
                // With no ParseFunction, text without the prefix counts as 0.
                return 0;
            }
        }

        /// <summary>
        /// bool.Parse ignores case, so "LITERAL::True" from a comparison node reads as true.
        /// </summary>
        public bool GetBooleanValue()
        {
            if ((ParseFunction != null) && _value.Contains("::"))
            {
                try
                {
                    // Text that is not a boolean yields false here, while the unparsed branch
                    // below throws instead.
                    return bool.Parse(Value);
                }
                catch (Exception)
                {
                    return false;
                }
            }
            else if (Value.StartsWith("LITERAL::", StringComparison.OrdinalIgnoreCase))
            {
                return bool.Parse(Value.Substring("LITERAL::".Length));
            }
            else
            {
                return false;
            }
        }

        public override string ToString()
        {
            // Returns the raw text, so ExpressionNode.ToString renders values unparsed.
            return RawValue;
        }

        public override void SetNode(InstructionNode node, int index)
        {
            // A value is a leaf, so attaching children has no effect.
            return;
        }

        public override ValueNode GetResult()
        {
            return this;
        }
    }
}
