/*
 * Tests that expression trees evaluate, print and round-trip through the designer. Trees are built
 * in code with V for leaf values and Fn for named functions, then evaluated with GetResult,
 * printed with ToString, or parsed back from text by ExpressionDesigner. ValueNode.ParseFunction
 * is static and shared by every node. The constructor clears it before each test, so only the
 * tests that set HostParse resolve TAG:: references. Results keep their LITERAL:: prefix in
 * RawValue.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using MibeNix;
using MibeNix.Instructions;
using MibeNix.Instructions.Math;
using Xunit;

// ValueNode.ParseFunction is shared by every node, so these tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

public class InstructionTests
{
    // Host-like parse: PREFIX::x references resolve, plain numbers read as numbers, other text is unknown.
    static readonly Dictionary<string, string> Tags = new Dictionary<string, string> { { "speed", "1500" }, { "doorClosed", "True" } };
    /// <summary>
    /// The first matching prefix wins. For example, "TAG::speed" gives the string "1500" from Tags,
    /// "LITERAL::abc" gives "abc", "12" gives the double 12.0 and "fast" gives null. An unknown tag
    /// name throws KeyNotFoundException.
    /// </summary>
    static readonly Func<string, object> HostParse = s =>
        s.StartsWith("TAG::") ? Tags[s.Substring(5)] :
        s.StartsWith("LITERAL::") ? s.Substring(9) :
        double.TryParse(s, out var d) ? (object)d : null;

    /// <summary>
    /// xUnit builds a new instance for each test, so every test starts with no parse function and a
    /// HostParse set by one test does not carry into the next.
    /// </summary>
    public InstructionTests() { ValueNode.ParseFunction = null; }

    static ValueNode V(string value) => new ValueNode { Value = value };

    /// <summary>
    /// Fills parameter slots 0 to n-1 in argument order. An unmapped name gives null (see 40), and
    /// any parameter then causes a NullReferenceException at SetNode.
    /// </summary>
    static ExpressionNode Fn(string name, params InstructionNode[] parameters)
    {
        var node = ExpressionNode.ParseExpressionNode(name);
        for (int i = 0; i < parameters.Length; i++) node.SetNode(parameters[i], i);
        return node;
    }

    [Fact]
    public void ParseExpressionNode_MapsNameToNode()
    {
        Assert.IsType<ArithmeticInstructionNode>(ExpressionNode.ParseExpressionNode("mult"));
        // The name lookup ignores case, and Text comes back in upper case.
        Assert.Equal("MULT", ExpressionNode.ParseExpressionNode("mult").Text);
        Assert.IsType<BranchNode>(ExpressionNode.ParseExpressionNode("IIF"));
        Assert.Null(ExpressionNode.ParseExpressionNode("FORMAT"));
    }

    [Fact]
    public void Arithmetic_FoldsLeftToRight()
    {
        // SUB folds from the left: (10 − 3) − 2 = 5. A right fold would give 10 − (3 − 2) = 9.
        Assert.Equal("LITERAL::5", Fn("SUB", V("LITERAL::10"), V("LITERAL::3"), V("LITERAL::2")).GetResult().RawValue);
    }

    [Fact]
    public void StringOps_ConcatAndMid()
    {
        Assert.Equal("LITERAL::abcd", Fn("CONCAT", V("LITERAL::ab"), V("LITERAL::cd")).GetResult().RawValue);
        // MID takes a 1-based start and a length: from "abcdef" it starts at position 2 and takes
        // 3 characters, giving "bcd".
        Assert.Equal("LITERAL::bcd", Fn("MID", V("LITERAL::abcdef"), V("LITERAL::2"), V("LITERAL::3")).GetResult().RawValue);
    }

    [Fact]
    public void Logic_ResolvesReferencesThroughHostParse()
    {
        ValueNode.ParseFunction = HostParse;
        // speed resolves to "1500", and 1500 > 1000 is True. doorClosed resolves to "True", so AND
        // yields True.
        var expr = Fn("AND", Fn("GREATERTHAN", V("TAG::speed"), V("LITERAL::1000")), V("TAG::doorClosed"));
        Assert.Equal("LITERAL::True", expr.GetResult().RawValue);
    }

    [Fact]
    public void Iif_TakesBranchByCondition()
    {
        // NOTEQUAL(a, a) is False, so IIF returns its third argument.
        var expr = Fn("IIF", Fn("NOTEQUAL", V("LITERAL::a"), V("LITERAL::a")), V("LITERAL::yes"), V("LITERAL::no"));
        Assert.Equal("LITERAL::no", expr.GetResult().RawValue);
    }

    [Fact]
    public void Values_ReadNumberAndBooleanWhateverThePrefixCase()
    {
        // The prefix is written "Literal::" here, not "LITERAL::", and the value is still read.
        Assert.Equal(12.5m, V("Literal::12.5").GetNumericValue());
        Assert.True(V("Literal::True").GetBooleanValue());
    }

    [Fact]
    public void ToString_WritesNestedCalls()
    {
        var expr = Fn("IIF", Fn("GREATERTHAN", V("TAG::speed"), V("LITERAL::100")), V("LITERAL::fast"), V("LITERAL::slow"));
        Assert.Equal("IIF(GREATERTHAN(TAG::speed,LITERAL::100),LITERAL::fast,LITERAL::slow)", expr.ToString());
    }

    [Fact]
    public void Designer_BuildsTreeFromTextAndGivesItBack()
    {
        using (var designer = new ExpressionDesigner("IIF(GREATERTHAN(TAG::speed, LITERAL::100),LITERAL::fast,LITERAL::slow)", HostParse))
        {
            // The root of the designer's only TreeView is the IIF node itself, and its three child
            // TreeNodes are the condition and the two branches.
            var root = designer.Controls.OfType<TreeView>().Single().Nodes.Cast<TreeNode>().Single();
            Assert.IsType<BranchNode>(root);
            Assert.Equal(3, root.Nodes.Count);
            // The input has a space after the first comma; Expression gives the text back without
            // it, in the same form ToString produces at 82.
            Assert.Equal("IIF(GREATERTHAN(TAG::speed,LITERAL::100),LITERAL::fast,LITERAL::slow)", designer.Expression);
        }
    }
}
