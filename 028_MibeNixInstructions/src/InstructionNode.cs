using System.Windows.Forms;

namespace MibeNix.Instructions
{
    /// <summary>
    /// A node of an expression tree: every node yields its value as a ValueNode and takes child nodes
    /// by parameter position.
    /// </summary>
    public abstract class InstructionNode : TreeNode
    {
        public abstract ValueNode GetResult();

        public abstract void SetNode(InstructionNode node, int index);
    }
}
