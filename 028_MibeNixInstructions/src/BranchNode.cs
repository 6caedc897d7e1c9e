namespace MibeNix.Instructions
{
    /// <summary>
    /// IIF(condition, whenTrue, whenFalse): only the chosen branch is evaluated.
    /// </summary>
    public class BranchNode : ExpressionNode
    {
        public override ValueNode GetResult()
        {
            return Parameters[0].GetResult().GetBooleanValue() ? Parameters[1].GetResult() : Parameters[2].GetResult();
        }
    }
}
