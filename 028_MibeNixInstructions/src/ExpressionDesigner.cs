/*
 * Edits an expression by turning its text into a tree of InstructionNode objects that are
 * themselves the TreeView's nodes, so the tree on screen and the tree that is evaluated are the
 * same objects. ParseNode and SplitArguments build the tree recursively, and ShowParameters copies
 * each function's Parameters into its TreeNode children. AddNode and RemoveSelected keep those two
 * lists in step. After every change, UpdateExpression rewrites the text from the root's ToString
 * and evaluates the root for a live result.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using MibeNix.Instructions;

namespace MibeNix
{
    /// <summary>
    /// Shows an expression such as "IIF(EQUAL(TAG::x,LITERAL::1),LITERAL::a,LITERAL::b)" as a tree of
    /// instruction nodes. Functions and values are added under the selected function, a value is
    /// edited in place (F2), and Expression gives the text back.
    /// </summary>
    public class ExpressionDesigner : Form
    {
        /// <summary>
        /// These are only the entries offered in the drop-down; ParseNode accepts whatever names
        /// ExpressionNode.ParseExpressionNode recognises.
        /// </summary>
        private static readonly string[] FunctionNames =
        {
            "IIF", "ADD", "SUB", "MULT", "DIV", "MOD", "CONCAT", "LEFT", "RIGHT", "MID", "INDEXOF",
            "GREATERTHAN", "LESSTHAN", "GREATERTHANOREQUAL", "LESSTHANOREQUAL", "EQUAL", "NOTEQUAL", "AND", "OR", "XOR"
        };

        /// <summary>
        /// HideSelection false keeps the target function highlighted while focus is on the buttons;
        /// LabelEdit is narrowed to value nodes by BeforeLabelEdit.
        /// </summary>
        private readonly TreeView tvExpression = new TreeView { Dock = DockStyle.Fill, LabelEdit = true, HideSelection = false };
        private readonly ComboBox cboFunction = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 170 };
        private readonly TextBox txtValue = new TextBox { Width = 200, Text = "LITERAL::" };
        private readonly TextBox txtExpression = new TextBox { Dock = DockStyle.Bottom, ReadOnly = true };
        private readonly Label lblResult = new Label { Dock = DockStyle.Bottom, Height = 22 };

        public ExpressionDesigner(string expression, Func<string, object> parseFunction)
        {
            // ParseFunction is static, so the function passed to the most recently built designer
            // is the one every ValueNode uses.
            ValueNode.ParseFunction = parseFunction;

            Text = "Expression Designer";
            Width = 640;
            Height = 480;
            StartPosition = FormStartPosition.CenterParent;

            cboFunction.Items.AddRange(FunctionNames);
            // Selecting the first entry ("IIF") means cboFunction.Text already holds a name before
            // the user picks one.
            cboFunction.SelectedIndex = 0;
            var btnAddFunction = new Button { Text = "Add function", AutoSize = true };
            var btnAddValue = new Button { Text = "Add value", AutoSize = true };
            var btnRemove = new Button { Text = "Remove", AutoSize = true };
            var btnOk = new Button { Text = "OK", DialogResult = DialogResult.OK };
            btnAddFunction.Click += (s, e) => AddNode(ExpressionNode.ParseExpressionNode(cboFunction.Text));
            // Each click creates a new ValueNode from the current text, so the same value can be
            // added several times as separate nodes.
            btnAddValue.Click += (s, e) => AddNode(new ValueNode { Value = txtValue.Text });
            btnRemove.Click += (s, e) => RemoveSelected();
            tvExpression.BeforeLabelEdit += (s, e) => e.CancelEdit = !(e.Node is ValueNode);
            tvExpression.AfterLabelEdit += (s, e) =>
            {
                // Label is null when the user cancels the edit; in that case the node's value is
                // left as it was.
                if (e.Label == null) return;
                ((ValueNode)e.Node).Value = e.Label;
                UpdateExpression();
            };

            var tools = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
            tools.Controls.AddRange(new Control[] { cboFunction, btnAddFunction, txtValue, btnAddValue, btnRemove });
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft };
            buttons.Controls.Add(btnOk);
            // Docking runs from the last control added to the first, so buttons takes the bottom
            // edge first, lblResult and txtExpression stack above it, tools takes the top, and the
            // tree, added first, fills what remains.
            Controls.AddRange(new Control[] { tvExpression, tools, txtExpression, lblResult, buttons });
            AcceptButton = btnOk;

            if (!string.IsNullOrWhiteSpace(expression))
            {
                // Trimming first lets ParseNode's EndsWith(")") test see a closing parenthesis
                // that is followed by spaces.
                InstructionNode root = ParseNode(expression.Trim());
                tvExpression.Nodes.Add(root);
                // ParseNode only fills Parameters; this second pass adds the matching TreeNode
                // children so the tree shows them.
                ShowParameters(root);
                tvExpression.ExpandAll();
            }
            UpdateExpression();
        }

        /// <summary>
        /// The expression the tree now holds, in NAME(p1,p2,...) form; empty when the tree is empty.
        /// </summary>
        public string Expression => tvExpression.Nodes.Count == 0 ? "" : tvExpression.Nodes[0].ToString();

        /// <summary>
        /// "NAME(a,b)" with a known NAME becomes that function node; anything else is kept as a value.
        /// </summary>
        private static InstructionNode ParseNode(string text)
        {
            int open = text.IndexOf('(');
            // A function is recognised only when the text has a name before its first '(' and ends
            // with ')'. Text such as "(1)" (open = 0), or a name ParseExpressionNode rejects, is
            // kept whole as a value.
            ExpressionNode function = open > 0 && text.EndsWith(")") ? ExpressionNode.ParseExpressionNode(text.Substring(0, open).Trim()) : null;
            if (function == null)
                return new ValueNode { Value = text };

            // For "ADD(1,MULT(2,3))", open = 3, the inner text is "1,MULT(2,3)", and the two
            // arguments are parsed recursively and appended in order at index Parameters.Count.
            // Only leading spaces are trimmed, so "1 ,2" keeps "1 ", and "ADD()" gets one empty
            // value as its parameter.
            foreach (string argument in SplitArguments(text.Substring(open + 1, text.Length - open - 2)))
                function.SetNode(ParseNode(argument.TrimStart()), function.Parameters.Count);
            return function;
        }

        /// <summary>
        /// Splits at commas outside parentheses: "1,ADD(2,3)" gives "1" and "ADD(2,3)".
        /// </summary>
        private static List<string> SplitArguments(string text)
        {
            var arguments = new List<string>();
            var current = new StringBuilder();
            // level counts open parentheses, so a comma is a separator only when it is outside
            // every nested call.
            int level = 0;
            foreach (char c in text)
            {
                if (c == ',' && level == 0)
                {
                    arguments.Add(current.ToString());
                    current.Clear();
                    continue;
                }
                if (c == '(') level++;
                if (c == ')') level--;
                current.Append(c);
            }
            // The last piece is always added, so "" gives one empty argument and "a," gives "a"
            // and "".
            arguments.Add(current.ToString());
            return arguments;
        }

        private static void ShowParameters(InstructionNode node)
        {
            if (!(node is ExpressionNode function)) return;
            foreach (InstructionNode parameter in function.Parameters)
            {
                node.Nodes.Add(parameter);
                ShowParameters(parameter);
            }
        }

        /// <summary>
        /// An empty tree takes any node as its root. If that root is a value, nothing can be added
        /// under it until it is removed.
        /// </summary>
        private void AddNode(InstructionNode node)
        {
            if (tvExpression.Nodes.Count == 0)
            {
                tvExpression.Nodes.Add(node);
            }
            else if (tvExpression.SelectedNode is ExpressionNode parent)
            {
                // The node is appended both to the function's Parameters (what is evaluated) and
                // to its TreeNode children (what is shown); skipping either would let the text and
                // the picture drift apart.
                parent.SetNode(node, parent.Parameters.Count);
                parent.Nodes.Add(node);
                parent.Expand();
            }
            else
            {
                // This is reached when nothing is selected or the selection is a value node, which
                // cannot take parameters.
                lblResult.Text = "Select a function to add to.";
                return;
            }
            // A new function takes the selection so its parameters go under it.
            if (node is ExpressionNode)
                tvExpression.SelectedNode = node;
            UpdateExpression();
        }

        private void RemoveSelected()
        {
            if (!(tvExpression.SelectedNode is InstructionNode node)) return;
            (node.Parent as ExpressionNode)?.Parameters.Remove(node);
            node.Remove();
            UpdateExpression();
        }

        private void UpdateExpression()
        {
            try
            {
                txtExpression.Text = Expression;
                // The whole tree is evaluated again on every change, so an incomplete function is
                // reported here after each edit.
                lblResult.Text = tvExpression.Nodes.Count == 0 ? "" : "Result: " + ((InstructionNode)tvExpression.Nodes[0]).GetResult().Value;
            }
            catch (Exception ex)
            {
                // A function still missing parameters has no text or result yet.
                lblResult.Text = "Incomplete: " + ex.Message;
            }
        }
    }
}
