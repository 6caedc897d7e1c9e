/*
 * Checks that KeyComponentModel and Component fill themselves from one row of a linked DataSet,
 * following the ID columns into child tables, and that Component raises change events. Models()
 * builds five tables joined by MODEL_Id, KEYCOMPONENT_Id and COMPONENT_Id. Each test takes one
 * parent row from that fixture and checks what the constructor collected. The tests expect child
 * rows of other parents to be ignored, empty strings to be dropped and row order to be kept.
 */
using System.Collections.Generic;
using System.Data;
using AlveZa;
using ValleTro;
using Xunit;

public class ValleTroTests
{
    /// <summary>
    /// A fresh DataSet is built on every call, so a test that renames a component cannot affect the
    /// others.
    /// </summary>
    static DataSet Models()
    {
        var ds = new DataSet();
        var model = ds.Tables.Add("MODEL");
        model.Columns.Add("MODEL_Id", typeof(int)); model.Columns.Add("MODELNUMBER"); model.Columns.Add("RECIPE");
        var key = ds.Tables.Add("KEYCOMPONENT");
        key.Columns.Add("KEYCOMPONENT_Id", typeof(int)); key.Columns.Add("MODEL_Id", typeof(int)); key.Columns.Add("NAME");
        var valid = ds.Tables.Add("VALIDVALUE");
        valid.Columns.Add("KEYCOMPONENT_Id", typeof(int)); valid.Columns.Add("PARTNUMBER");
        var comp = ds.Tables.Add("COMPONENT");
        comp.Columns.Add("COMPONENT_Id", typeof(int)); comp.Columns.Add("NAME"); comp.Columns.Add("DISPLAY");
        var part = ds.Tables.Add("PARTNUMBER");
        part.Columns.Add("COMPONENT_Id", typeof(int)); part.Columns.Add("NUMBER");

        model.Rows.Add(1, "M-100", "R1"); model.Rows.Add(2, "M-200", "R2");
        // Model 1 owns key components 10 (Pump) and 12 (Motor), and model 2 owns 11 (Valve); 12
        // has no VALIDVALUE rows at all.
        key.Rows.Add(10, 1, "Pump"); key.Rows.Add(11, 2, "Valve"); key.Rows.Add(12, 1, "Motor");
        // Key component 10 gets "P-1", "" and "P-2", with 11's "V-1" between them, so parent
        // filtering, dropping the empty value and keeping order are all exercised at once.
        valid.Rows.Add(10, "P-1"); valid.Rows.Add(10, ""); valid.Rows.Add(11, "V-1"); valid.Rows.Add(10, "P-2");
        comp.Rows.Add(5, "Housing", "Main Housing"); comp.Rows.Add(6, "Lid", "Lid");
        // Component 5's part numbers H-1 and H-2 are split by component 6's L-1, so only a filter
        // on COMPONENT_Id gives exactly H-1, H-2.
        part.Rows.Add(5, "H-1"); part.Rows.Add(6, "L-1"); part.Rows.Add(5, "H-2");
        return ds;
    }

    [Fact]
    public void Model_LoadsOwnKeyComponentsWithTheirNonEmptyValidValues()
    {
        var m = new KeyComponentModel(Models().Tables["MODEL"].Rows[0]);
        Assert.Equal("M-100", m.ModelNumber);
        Assert.Equal("R1", m.Recipe);
        Assert.Equal(new[] { "Pump", "Motor" }, new[] { m.KeyComponents[0].Name, m.KeyComponents[1].Name });
        Assert.Equal(new[] { "P-1", "P-2" }, m.KeyComponents[0].ValidValues);
        // Assert.Empty fails on null, so a key component without valid values must get an empty
        // list, not a null one.
        Assert.Empty(m.KeyComponents[1].ValidValues);
    }

    [Fact]
    public void Component_LoadsItsPartNumbers()
    {
        var c = new Component(Models().Tables["COMPONENT"].Rows[0]);
        Assert.Equal("Main Housing", c.Display);
        Assert.Equal(new[] { "H-1", "H-2" }, c.PartNumbers);
    }

    [Fact]
    public void Component_NameChangeCarriesOldAndNewName()
    {
        var c = new Component(Models().Tables["COMPONENT"].Rows[1]);
        PropertyChangedWithValuesEventArgs args = null;
        var changed = new List<string>();
        // args holds only the last event received. Row 1 has Name and Display both "Lid", so if
        // Display also raised this event, NewValue would be "Top Cover". The test expects the
        // with-values event only for Name, and the plain event for both, in order.
        c.PropertyChanged_WithValues += (s, e) => args = e;
        c.PropertyChanged += (s, e) => changed.Add(e.PropertyName);
        c.Name = "Cover";
        c.Display = "Top Cover";
        Assert.Equal("Lid", args.OldValue);
        Assert.Equal("Cover", args.NewValue);
        Assert.Equal(new[] { "Name", "Display" }, changed);
    }
}
