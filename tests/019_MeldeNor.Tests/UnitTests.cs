/*
 * Checks the unit catalogue: FindUnit finds the unit named at the end of a label, AddUnit appends
 * it in parentheses, RemoveUnit strips it even in upper case, and GetAll covers five groups.
 */
using System.Linq;
using MeldeNor.Engine.Units;
using Xunit;

public class UnitTests
{
    [Fact]
    public void FindUnit_GuessesTheUnitAtTheEndOfALabel_AndAddRemoveUnitWriteIt()
    {
        Assert.Same(Pressure.Torr, Unit.FindUnit("Chamber pressure (torr)"));
        Assert.Equal("12 (Gallons/min.)", Unit.AddUnit("12", Flow.GallonsPerMinute));
        Assert.Equal("Flow", Unit.RemoveUnit("Flow (GALLONS/MIN.)", Flow.GallonsPerMinute));
        Assert.Contains(Unit.GetAll(), u => u == Mass.Ounces && u.Group == "Mass");
        Assert.Equal(5, Unit.GetAll().Select(u => u.Group).Distinct().Count());
    }
}
