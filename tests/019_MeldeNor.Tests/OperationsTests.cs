/*
 * These tests run OperationsForm on copies of a one-sequence ManualOperation.xml, edit its
 * operation tree through menu items and dialogs, and press button1 to save. Saved then
 * deserializes the file again for the checks. They cover removing a spawned operation, adding a
 * quick prompt with the operation it spawns, removing after a save, loading two operations that
 * spawn each other, and the quick prompt being its sequence's entry point.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using MeldeNor.Engine.ManualOperation;
using Xunit;

/// <summary>The manual-operation sequence editor on a ManualOperation.xml of one sequence.</summary>
public class OperationsTests
{
    /// <summary>
    /// Each test works on its own copy, so saving never changes the shared data file.
    /// </summary>
    static string Copy()
    {
        string folder = Support.NewFolder();
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "ManualOperation.xml"), folder + "ManualOperation.xml");
        return folder;
    }

    /// <summary>
    /// The file is read back whole as a UIOperationSequence, the same way the form saved it.
    /// </summary>
    static UIOperationSequence Saved(string folder)
    {
        using (var reader = File.OpenText(folder + "ManualOperation.xml"))
            return (UIOperationSequence)new XmlSerializer(typeof(UIOperationSequence)).Deserialize(reader);
    }

    [Fact]
    public void RemovingASpawnedOperation_ClearsTheLinksToIt_AndSaveWritesTheFile()
    {
        string folder = Copy();
        using (var form = new OperationsForm(folder))
        {
            form.Show();
            var tree = Support.Field<TreeView>(form, "operationTree");
            TreeNode sequence = tree.Nodes.Cast<TreeNode>().Single();
            // The sequence node shows the sequence name and its entry point, Fill and Start.
            Assert.Equal("Fill -> Start", sequence.Text);
            Assert.Equal(new[] { "Start filling (Start)", "Open valve (Valve)" }, sequence.Nodes.Cast<TreeNode>().Select(n => n.Text));
            // The Start operation's child node names the operation it spawns, Valve.
            Assert.Equal("Spawn: Valve", sequence.Nodes[0].Nodes[0].Text);

            tree.SelectedNode = sequence.Nodes[1];
            Support.Field<ToolStripMenuItem>(form, "removeToolStripMenuItem").PerformClick();
            // Searching by key across the whole tree finds nothing, so the Spawn: Valve link under
            // Start went with the removed operation.
            Assert.Empty(tree.Nodes.Find("Valve", true));

            // button1 writes ManualOperation.xml, which Saved reads after the form is disposed.
            Support.Field<Button>(form, "button1").PerformClick();
        }
        var operations = Saved(folder).Sequences.Single().Operations;
        Assert.Equal("Start", operations.Single().Name);
        // The saved Start operation no longer points at the removed Valve operation.
        Assert.Null(operations.Single().SpawnOperation);
    }

    [Fact]
    public void QuickOperation_AddsAPromptAndTheOperationItSpawns()
    {
        string folder = Copy();
        using (var form = new OperationsForm(folder))
        {
            form.Show();
            // The handler fills the QuickCreate dialog that the menu item opens. It ticks the
            // prompt option, sets the Setpoint tag as the write tag and the Counter tag as the
            // write value, then presses Done.
            using (Support.WhenShown<QuickCreate>(q =>
            {
                Support.Field<CheckBox>(q, "createPromptCheckBox").Checked = true;
                Support.Field<TextBox>(q, "writeTagBox").Text = "TAGGROUP::Demo::TAG::Setpoint";
                Support.Field<TextBox>(q, "writeValueBox").Text = "TAGGROUP::Demo::TAG::Counter";
                Support.Field<Button>(q, "doneButton").PerformClick();
            }))
                Support.Field<ToolStripMenuItem>(form, "quickOperationToolStripMenuItem").PerformClick();
            Support.Field<Button>(form, "button1").PerformClick();
        }
        // The quick sequence is saved after the original one, at index 1.
        UISequence quick = Saved(folder).Sequences[1];
        UIOperation prompt = quick.Operations[0], spawn = quick.Operations[1];
        Assert.StartsWith("QuickSequence", quick.Name);
        Assert.Equal(spawn.Name, prompt.SpawnOperation.Name);
        // Operation and trigger types are saved as the integer values of their enums, written as
        // strings.
        Assert.Equal(((int)OperationType.Prompt).ToString(), prompt.Type);
        Assert.Equal(((int)TriggerTypes.ParentOperation).ToString(), spawn.TriggerType);
        // The write value box becomes the spawned operation's write tag, and the write tag box
        // becomes its field destination.
        Assert.Equal("TAGGROUP::Demo::TAG::Counter", spawn.WriteTags.Single().Name);
        Assert.Equal("TAGGROUP::Demo::TAG::Setpoint", spawn.OperationFields.Single().Destination);
    }

    [Fact]
    public void AfterSaving_AnOperationCanStillBeRemoved()
    {
        string folder = Copy();
        using (var form = new OperationsForm(folder))
        {
            form.Show();
            var tree = Support.Field<TreeView>(form, "operationTree");
            // Saving before the removal checks that the form's state still allows edits after a
            // save.
            Support.Field<Button>(form, "button1").PerformClick();

            tree.SelectedNode = tree.Nodes[0].Nodes[1];
            Support.Field<ToolStripMenuItem>(form, "removeToolStripMenuItem").PerformClick();
            Support.Field<Button>(form, "button1").PerformClick();
        }
        Assert.Equal("Start", Saved(folder).Sequences.Single().Operations.Single().Name);
    }

    [Fact]
    public void TwoOperationsThatSpawnEachOther_Load()
    {
        string folder = Support.NewFolder();
        // A spawns B and B spawns A, so loading must follow spawn links without looping forever.
        File.WriteAllText(folder + "ManualOperation.xml", "<SEQUENCEOFOPERATIONS><SEQUENCE><Name>Loop</Name><EntryPoint>A</EntryPoint>" +
            "<OPERATION><Name>A</Name><SpawnOperation><Name>B</Name></SpawnOperation></OPERATION>" +
            "<OPERATION><Name>B</Name><SpawnOperation><Name>A</Name></SpawnOperation></OPERATION></SEQUENCE></SEQUENCEOFOPERATIONS>");
        using (var form = new OperationsForm(folder))
        {
            TreeNode sequence = Support.Field<TreeView>(form, "operationTree").Nodes.Cast<TreeNode>().Single();
            // Operation nodes are keyed by operation name.
            Assert.Equal(new[] { "A", "B" }, sequence.Nodes.Cast<TreeNode>().Select(n => n.Name));
            Assert.Equal("Spawn: B", sequence.Nodes[0].Nodes[0].Text);
        }
    }

    [Fact]
    public void QuickPrompt_IsTheEntryPointOfItsSequence()
    {
        UISequence quick;
        // The dialog is shown by GetSequence, and the WhenShown handler fills it in.
        using (var dialog = new QuickCreate())
        using (Support.WhenShown<QuickCreate>(q =>
        {
            Support.Field<CheckBox>(q, "createPromptCheckBox").Checked = true;
            Support.Field<Button>(q, "doneButton").PerformClick();
        }))
            quick = dialog.GetSequence();
        Assert.Equal(quick.Operations[0].Name, quick.EntryPoint);
    }
}
