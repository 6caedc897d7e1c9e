namespace MeldeNor.SnifferTests.Ui.Contexts
{
    /// <summary>
    /// Where points dragged in the tests editor are dropped: it holds the repository the tests come from.
    /// </summary>
    public class TestPointDropTarget
    {
        public TestPointDropTarget(SnifferTestRepoBase testsRepo)
        {
            TestsRepo = testsRepo;
        }

        public SnifferTestRepoBase TestsRepo { get; }
    }
}
