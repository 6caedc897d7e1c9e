/*
 * Base for operator nodes that hold an ordered list of child nodes and compute a ValueNode from
 * them. ParseExpressionNode turns an operator name into the matching concrete node and stamps the
 * upper-cased name into Text. Children are then attached through SetNode. ToString renders the
 * tree back as NAME(arg,arg), using each child's own ToString.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MibeNix.Instructions.Comparison;
using MibeNix.Instructions.Math;
using MibeNix.Instructions.String;

namespace MibeNix.Instructions
{
    public abstract class ExpressionNode : InstructionNode
    {
        public List<InstructionNode> Parameters { get; set; } = new List<InstructionNode>();

        /// <summary>
        /// Sets display properties inherited from InstructionNode; ParseExpressionNode later
        /// overwrites Text.
        /// </summary>
        protected ExpressionNode()
        {
            Text = "Expression";
            BackColor = System.Drawing.Color.FromArgb(255, 225, 151, 33);
            ImageKey = "expression";
            SelectedImageKey = "expression";
        }

        public override string ToString()
        {
            // With Text "Expression ADD", only the second word, ADD, is used as the name.
            string name = Text.Contains(" ") ? Text.Split(' ')[1] : Text;
            string combinedParams = "";
            Parameters.ForEach(p => combinedParams = combinedParams + p + ",");
            // The trailing comma is cut off, so children a and b give "ADD(a,b)".
            return name + "(" + combinedParams.Substring(0, combinedParams.Length - 1) + ")";
        }

        public override void SetNode(InstructionNode node, int index)
        {
            // Insert shifts later children right, so index must lie between 0 and the current
            // count.
            Parameters.Insert(index, node);
        }

        public static ExpressionNode ParseExpressionNode(string prefix)
        {
            ExpressionNode node = null;

            // Upper-casing makes the match case-insensitive, so "mult" reaches the MULT case.
            prefix = prefix.ToUpper();

            switch (prefix)
            {
                case "IIF":
                    node = new BranchNode();
                    break;
                case "ADD":
                case "SUB":
                case "MULT":
                case "DIV":
                case "MOD":
                    // The TryParse result is ignored. Each case label spells an enum member when
                    // case is ignored, so MULT maps to Mult.
                    Enum.TryParse(prefix, true, out ArithmeticInstructionNode.ArithmeticType arithType);
                    node = new ArithmeticInstructionNode(arithType);
                    break;
                case "CONCAT":
                case "LEFT":
                case "RIGHT":
                case "MID":
                case "INDEXOF":
                    Enum.TryParse(prefix, true, out StringInstructionNode.StringOperationType strOpType);
                    node = new StringInstructionNode(strOpType);
                    break;
                case "GREATERTHAN":
                case "LESSTHAN":
                case "GREATERTHANOREQUAL":
                case "LESSTHANOREQUAL":
                case "EQUAL":
                case "NOTEQUAL":
                case "AND":
                case "OR":
                case "XOR":
                    Enum.TryParse(prefix, true, out ComparisonInstructionNode.ComparisonType compType);
                    node = new ComparisonInstructionNode(compType);
                    break;
            }


            // Unknown names fall through with node still null, and null is returned to the caller.
            if(node != null)
                node.Text = prefix;

            return node;
        }
    }
}
