/*
 * Evaluates arithmetic over child nodes as decimal and wraps the result as "LITERAL::" text in a
 * new ValueNode. The constructor fixes the operation, and GetResult dispatches to a helper. Each
 * helper reads every parameter through GetResult().GetNumericValue() and folds left to right, so
 * nested expressions are evaluated first.
 */
using System.Collections.Generic;
using System.Linq;

namespace MibeNix.Instructions.Math
{
    public class ArithmeticInstructionNode : ExpressionNode
    {
        public enum ArithmeticType
        {
            Add,
            Sub,
            Mult,
            Div,
            Mod,
        }

        private ArithmeticType type;

        public ArithmeticInstructionNode(ArithmeticType type)
        {
            this.type = type;
        }

        /// <summary>
        /// The decimal is formatted with its default ToString, so 10 / 4 becomes "LITERAL::2.5".
        /// </summary>
        public override ValueNode GetResult()
        {
            switch (type)
            {
                case ArithmeticType.Add:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Add(Parameters)}")
                    };
                case ArithmeticType.Sub:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Sub(Parameters)}")
                    };
                case ArithmeticType.Mult:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Mult(Parameters)}")
                    };
                case ArithmeticType.Div:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Div(Parameters)}")
                    };
                case ArithmeticType.Mod:
                    return new ValueNode()
                    {
                        Value = string.Format($"LITERAL::{Mod(Parameters)}")
                    };
            }

            // Reached only for a type value outside the declared enum members.
            return null;
        }

        private decimal Add(List<InstructionNode> nodes)
        {
            // Sum over an empty list yields 0. The other helpers index nodes[0] and so need at
            // least one operand.
            return nodes.Sum(instructionNode => instructionNode.GetResult().GetNumericValue());
        }

        /// <summary>
        /// Folds left: operands 10, 3, 2 give (10 - 3) - 2 = 5, and a single operand is returned
        /// unchanged.
        /// </summary>
        private decimal Sub(List<InstructionNode> nodes)
        {
            decimal res = nodes[0].GetResult().GetNumericValue();

            for (int i = 1; i < nodes.Count; i++)
            {
                res -= nodes[i].GetResult().GetNumericValue();
            }

            return res;
        }

        private decimal Mult(List<InstructionNode> nodes)
        {
            decimal res = nodes[0].GetResult().GetNumericValue();

            for (int i = 1; i < nodes.Count; i++)
            {
                res *= nodes[i].GetResult().GetNumericValue();
            }

            return res;
        }

        /// <summary>
        /// Operands 100, 5, 2 give 10. A zero operand makes the decimal division throw
        /// DivideByZeroException.
        /// </summary>
        private decimal Div(List<InstructionNode> nodes)
        {
            decimal res = nodes[0].GetResult().GetNumericValue();

            for (int i = 1; i < nodes.Count; i++)
            {
                res /= nodes[i].GetResult().GetNumericValue();
            }

            return res;
        }

        /// <summary>
        /// Folds left as remainder: 17, 5, 3 gives (17 % 5) % 3 = 2. The result takes the sign of
        /// the dividend.
        /// </summary>
        private decimal Mod(List<InstructionNode> nodes)
        {
            decimal res = nodes[0].GetResult().GetNumericValue();

            for (int i = 1; i < nodes.Count; i++)
            {
                res %= nodes[i].GetResult().GetNumericValue();
            }

            return res;
        }
    }
}
