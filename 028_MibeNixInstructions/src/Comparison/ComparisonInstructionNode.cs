/*
 * Evaluates relational and boolean operators over child instruction nodes and returns the outcome
 * as a new ValueNode whose text is "LITERAL::True" or "LITERAL::False". The constructor fixes the
 * operator, and GetResult dispatches on it. The four ordering comparisons read only the first two
 * parameters, as numbers. Equality and the logical operators fold across every parameter through
 * private helpers. Each operand is evaluated by calling its own GetResult, so nested expressions
 * resolve recursively down to ValueNode leaves.
 */
using System.Collections.Generic;

namespace MibeNix.Instructions.Comparison
{
    public class ComparisonInstructionNode : ExpressionNode
    {
        public enum ComparisonType
        {
            GreaterThan,
            GreaterThanOrEqual,
            LessThan,
            LessThanOrEqual,
            Equal,
            NotEqual,
            And,
            Or,
            Xor,
        }

        /// <summary>
        /// Set once by the constructor; ExpressionNode.ParseExpressionNode picks it from the
        /// upper-cased operator name.
        /// </summary>
        private ComparisonType type;

        public ComparisonInstructionNode(ComparisonType type)
        {
            this.type = type;
        }

        public override ValueNode GetResult()
        {
            switch (type)
            {
                // Only Parameters[0] and Parameters[1] are read, so extra parameters are ignored
                // and fewer than two throws from the list indexer. bool formats as "True"/"False",
                // so 5 > 3 yields "LITERAL::True".
                case ComparisonType.GreaterThan:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Parameters[0].GetResult().GetNumericValue() > Parameters[1].GetResult().GetNumericValue()}")
                    };
                case ComparisonType.LessThan:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Parameters[0].GetResult().GetNumericValue() < Parameters[1].GetResult().GetNumericValue()}")
                    };
                case ComparisonType.GreaterThanOrEqual:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Parameters[0].GetResult().GetNumericValue() >= Parameters[1].GetResult().GetNumericValue()}")
                    };
                case ComparisonType.LessThanOrEqual:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Parameters[0].GetResult().GetNumericValue() <= Parameters[1].GetResult().GetNumericValue()}")
                    };
                case ComparisonType.Equal:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{EqualTo(Parameters)}")
                    };
                case ComparisonType.NotEqual:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{!EqualTo(Parameters)}")
                    };
                case ComparisonType.And:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{And(Parameters)}")
                    };
                case ComparisonType.Or:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Or(Parameters)}")
                    };
                case ComparisonType.Xor:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Xor(Parameters)}")
                    };
            }

            // Reached only for a type value outside the declared enum members.
            return null;
        }

        /// <summary>
        /// Compares Value text, not numbers: "LITERAL::5" and "LITERAL::5.0" differ, so Equal is
        /// false for them. Every operand is checked against the first, and a single operand gives
        /// true.
        /// </summary>
        private bool EqualTo(List<InstructionNode> nodes)
        {
            bool res = true;
            var first = nodes[0].GetResult().Value;

            for (int i = 1; i < nodes.Count; i++)
            {
                res &= first == nodes[i].GetResult().Value;
            }

            return res;
        }

        private bool And(List<InstructionNode> nodes)
        {
            // The compound &, | and ^ in these folds do not short-circuit, so every operand is
            // evaluated even after the result is settled.
            bool res = nodes[0].GetResult().GetBooleanValue();

            for (int i = 1; i < nodes.Count; i++)
            {
                res &= nodes[i].GetResult().GetBooleanValue();
            }

            return res;
        }

        private bool Or(List<InstructionNode> nodes)
        {
            bool res = nodes[0].GetResult().GetBooleanValue();

            for (int i = 1; i < nodes.Count; i++)
            {
                res |= nodes[i].GetResult().GetBooleanValue();
            }

            return res;
        }

        private bool Xor(List<InstructionNode> nodes)
        {
            bool res = nodes[0].GetResult().GetBooleanValue();

            for (int i = 1; i < nodes.Count; i++)
            {
                // Chained over many operands, this is true when an odd number of them are true:
                // true, true, true gives true.
                res = res ^ nodes[i].GetResult().GetBooleanValue();
            }

            return res;
        }
    }
}
