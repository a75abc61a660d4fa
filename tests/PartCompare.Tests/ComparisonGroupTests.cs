/*
 * Checks how ComparisonGroup pairs one property group of a reference set and a modified set into
 * named items.
 */
using System.Linq;
using PartCompare;
using PartCompare.Application;
using PartCompare.Domain.Entities;
using Xunit;

public class ComparisonGroupTests
{
    static DocumentProperties Props(params (string group, string name, string value)[] items)
    {
        return new DocumentProperties(items.Select(i => new DocumentProperty(i.group, i.name, i.value)));
    }

    [Fact]
    public void OneSidedPropertiesGetNAAndPhysicalOnesAreSkippedByDefault()
    {
        // The padded " 1.5 " shows that values are trimmed; Material has a null value and is
        // expected in neither group.
        var reference = Props(("PhysicalProperties", "Mass", " 1.5 "), ("PhysicalProperties", "Volume", "2"),
            ("PhysicalProperties", "Density", "7800"), ("Summary", "Title", "x"));
        var modified = Props(("PhysicalProperties", "Mass", "1.75"), ("PhysicalProperties", "Area", "3"),
            ("PhysicalProperties", "Center of Gravity", "0, 0, 0"), ("PhysicalProperties", "Material", null));

        var group = new ComparisonGroup("PhysicalProperties", reference, modified);

        Assert.Equal("Physical Properties", group.Name);
        // By default Volume, Area and Center of Gravity are dropped, and Density, present only in
        // the reference, gets AppConstants.NA on the modified side.
        Assert.Equal(new[] { "Mass", "Density" }, group.Items.Select(i => i.Name));
        Assert.Equal(("1.5", "1.75"), (group.Items[0].ReferenceValue, group.Items[0].ModifiedValue));
        Assert.Equal(("7800", AppConstants.NA), (group.Items[1].ReferenceValue, group.Items[1].ModifiedValue));

        var all = new ComparisonGroup("PhysicalProperties", reference, modified, false);
        // With false, nothing is skipped: the modified set's names come first in their order, then
        // the names found only in the reference.
        Assert.Equal(new[] { "Mass", "Area", "Center of Gravity", "Volume", "Density" }, all.Items.Select(i => i.Name));
    }
}
