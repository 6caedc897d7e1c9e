using AlveZa.Components.Tags;
using Xunit;

public class TagTests
{
    [Fact]
    public void Placeholder() { Assert.NotNull(new TagList()); }
}
