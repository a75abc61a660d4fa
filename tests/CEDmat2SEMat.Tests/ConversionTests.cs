/*
 * Runs the converter's entry point on a two-row CSL material table and checks the tab-separated
 * library it writes. Records are split on tabs, the first field names the record kind, and
 * material, matprop and facestyle records are then looked up by name. Both rows are called steel,
 * so the second must come out renamed.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using Xunit;

// The tool keeps its materials in statics and ends by quitting the host: one run per test process.
public class ConversionTests
{
    [Fact]
    public void CslLibraryBecomesAMaterialLibraryWithSuffixedDuplicateDensityAndFaceStyles()
    {
        // A fresh name per run keeps input and output apart from leftovers of earlier runs.
        string csl = Path.Combine(Path.GetTempPath(), "ced_" + Guid.NewGuid().ToString("N") + ".csl");
        string name = "ced_" + Guid.NewGuid().ToString("N");
        File.WriteAllLines(csl, new[]
        {
            "Material library",
            "'ID','Name','Class','Density','Reflectance','Transparency','Red','Green','Blue'",
            "'1','steel','metal','0.00785','0.5','0','0.6','0.4','0.2'",
            "'2','steel','alloy','0.0079','1','0.25','0.1','0.2','0.3'",
        });
        // The library lands under the test's base directory in Materials, named after the target's
        // file name. The folder given in the argument plays no part in where it is written.
        string mtl = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Materials", name + ".mtl");
        try
        {
            typeof(MtlConversion.Resource1).Assembly.EntryPoint.Invoke(null, new object[] { new[] { csl, "/any/folder/" + name + ".mtl" } });

            Assert.True(File.Exists(mtl), "no library " + mtl);
            var records = File.ReadAllLines(mtl).Select(l => l.Split('\t')).ToArray();
            // Duplicate names get a counter, so the second steel becomes steel1.
            Assert.Equal(new[] { "steel|metal", "steel1|alloy" }, records.Where(r => r[0] == "material").Select(r => r[1] + "|" + r[2]));
            string Prop(string material, string property) => records.Single(r => r[0] == "matprop" && r[1] == material && r[2] == property)[3];
            // Density is scaled by a million: 0.00785 gives 7850.
            Assert.Equal(7850, double.Parse(Prop("steel", "Density"), CultureInfo.InvariantCulture), 6);
            Assert.Equal(7900, double.Parse(Prop("steel1", "Density"), CultureInfo.InvariantCulture), 6);
            Assert.Equal("Metal:Steel", Prop("steel", "Face Style"));
            Assert.Equal("Alloy:Steel1", Prop("steel1", "Face Style"));

            // facestyle, name, ambient r g b (reflectance × colour), diffuse r g b, opacity (1 − transparency)
            double[] Style(string styleName) => records.Single(r => r[0] == "facestyle" && r[1] == styleName).Skip(2).Select(v => double.Parse(v, CultureInfo.InvariantCulture)).ToArray();
            // Ambient is reflectance × colour: 0.5 × (0.6, 0.4, 0.2) = (0.3, 0.2, 0.1), and
            // opacity is 1 − 0 = 1. With reflectance 1, ambient equals diffuse, and 1 − 0.25 gives
            // 0.75.
            AssertClose(new[] { 0.3, 0.2, 0.1, 0.6, 0.4, 0.2, 1 }, Style("Metal:Steel"));
            AssertClose(new[] { 0.1, 0.2, 0.3, 0.1, 0.2, 0.3, 0.75 }, Style("Alloy:Steel1"));
        }
        finally
        {
            File.Delete(csl);
            File.Delete(mtl);
        }
    }

    /// <summary>
    /// Compares element by element within 1e-6 and names the index of the first mismatch.
    /// </summary>
    private static void AssertClose(double[] expected, double[] actual)
    {
        Assert.Equal(expected.Length, actual.Length);
        for (int i = 0; i < expected.Length; i++) Assert.True(Math.Abs(expected[i] - actual[i]) < 1e-6, "value " + i + ": " + actual[i] + " instead of " + expected[i]);
    }
}
