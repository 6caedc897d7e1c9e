/*
 * Performs string operations on child node values, which carry a "LITERAL::" prefix. Each
 * operation strips that prefix from its inputs, works on the bare text and puts one prefix back,
 * so results can feed further string nodes. Numeric arguments such as lengths and positions are
 * read with GetNumericValue and truncated to int by the cast.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace MibeNix.Instructions.String
{
    public class StringInstructionNode : ExpressionNode
    {
        public enum StringOperationType
        {
            Concat,
            Left,
            Right,
            Mid,
            IndexOf,
        }

        private StringOperationType type;

        public StringInstructionNode(StringOperationType type)
        {
            this.type = type;
        }

        public override ValueNode GetResult()
        {
            switch (type)
            {
                case StringOperationType.Concat:
                    return new ValueNode()
                    {
                        Value = (Concat(Parameters) ?? "")
                    };
                // The cast truncates toward zero, so a length of 2.9 becomes 2.
                case StringOperationType.Left:
                    return new ValueNode()
                    {
                        Value = StringLeft(Parameters[0].GetResult().Value, (int)Parameters[1].GetResult().GetNumericValue())
                    };
                case StringOperationType.Right:
                    return new ValueNode()
                    {
                        Value = StringRight(Parameters[0].GetResult().Value, (int)Parameters[1].GetResult().GetNumericValue())
                    };
                case StringOperationType.Mid:
                    return new ValueNode()
                    {
                        Value = Mid(Parameters[0].GetResult().Value,
                                        (int)Parameters[1].GetResult().GetNumericValue(),
                                        (int)Parameters[2].GetResult().GetNumericValue()) ?? ""
                    };
                // Both texts also lose every "(" before the search. The 0-based position, or -1
                // when absent, is returned as a literal: "LITERAL::hello" and "LITERAL::ll" give
                // "LITERAL::2".
                case StringOperationType.IndexOf:
                    return new ValueNode()
                    {
                        Value = $"LITERAL::{Parameters[0].GetResult().Value.Replace("LITERAL::", "").Replace("(", "").IndexOf(Parameters[1].GetResult().Value.Replace("LITERAL::", "").Replace("(", ""))}"
                    };
            }

            return null;
        }

        /// <summary>
        /// Needs at least one operand. The prefix is removed wherever it appears in an operand, so
        /// "LITERAL::ab" and "LITERAL::cd" give "LITERAL::abcd".
        /// </summary>
        private string Concat(List<InstructionNode> nodes)
        {
            string res = nodes[0].GetResult().Value.Replace("LITERAL::", "");

            for (int i = 1; i < nodes.Count; i++)
            {
                res = res + nodes[i].GetResult().Value.Replace("LITERAL::", "");
            }

            return $"LITERAL::{res}";
        }

        public static string Mid(string value, int start, int length)
        {
            // start is 1-based: Mid("LITERAL::abcdef", 2, 3) gives "LITERAL::bcd";
            // out-of-range values throw.
            return $"LITERAL::{value.Replace("LITERAL::", "").Substring(start - 1, length)}";
        }

        public string StringRight(string value, int length)
        {
            string stripped = value.Replace("LITERAL::", "");
            // Max clamps the start at 0, so a length beyond the text returns all of it.
            // "LITERAL::abcdef" with 2 gives "LITERAL::ef", and with 10 gives "LITERAL::abcdef".
            return $"LITERAL::{stripped.Substring(System.Math.Max(0, stripped.Length - length))}";
        }

        public string StringLeft(string value, int maxLength)
        {
            //Check if the value is valid
            if (string.IsNullOrEmpty(value) || maxLength > value.Length)
            {
                // The length test counts the prefixed value. For "LITERAL::abc" (12 characters), a
                // maxLength of 5 does not qualify and falls to the else branch.
                return value;
            }
            else
            {
                //Take the first chars
                string stripped = value.Replace("LITERAL::", "");
                // Min keeps Substring in range: "LITERAL::abcdef" with 3 gives "LITERAL::abc", and
                // "LITERAL::abc" with 5 gives "LITERAL::abc".
                return "LITERAL::" + stripped.Substring(0, System.Math.Min(maxLength, stripped.Length));
            }
        }
    }
}
