/*
 * Runs the INVmat2SEMat tool on small tab-separated .adsklib libraries, either by invoking its
 * entry point through reflection or in a child process, and checks the .mtl it writes into a
 * Materials folder beside the test assembly. One test checks each property's conversion factor;
 * others check the existing-file message, the error code for an argument that is not a library,
 * and the writable-folder check. The result code is read from a private static Status field.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using INVmat2SEMat;
using Xunit;

// The tool keeps its state in statics: the tests of this class run one after the other.
public class MigrationTests
{
    /// <summary>
    /// Invokes Main with the given arguments and then reads the private static Status field as an
    /// ErrorCode.
    /// </summary>
    private static ErrorCode RunMain(params string[] args)
    {
        typeof(INVMATtoMtlConversion).Assembly.EntryPoint.Invoke(null, new object[] { args });
        return (ErrorCode)typeof(INVMATtoMtlConversion).GetField("Status", BindingFlags.NonPublic | BindingFlags.Static).GetValue(null);
    }

    [Fact]
    public void LibraryMigratesWithTheFactorsOfEachValueAndTheGenericAssetForAMaterialWithoutOne()
    {
        // A GUID name keeps both the library and its output file unique to this run.
        string name = "inv_" + Guid.NewGuid().ToString("N");
        string lib = Path.Combine(Path.GetTempPath(), name + ".adsklib");
        File.WriteAllLines(lib, new[]
        {
            "library\tTest Materials\tTEST-LIB",
            "physical\tSteel-Phys\tSteel",
            "float\tstructural_Density\tDensity\t7850",
            "float\tstructural_Thermal_expansion_coefficient\tThermal Expansion Coefficient\t12",
            "float\tstructural_Thermal_conductivity\tThermal Conductivity\t45",
            "float\tstructural_Specific_heat\tSpecific Heat\t0.46",
            "float\tstructural_Young_modulus\tYoung's Modulus\t210",
            "float\tstructural_Poisson_ratio\tPoisson's Ratio\t0.3",
            "float\tstructural_Minimum_yield_stress\tYield Strength\t0.25",
            "float\tstructural_Minimum_tensile_strength\tTensile Strength\t0.4",
            "string\tstructural_Description\tDescription\tsteel",
            "material\tSteel\tMetal\tTest Materials:Steel-Phys",
            "material\tPlastic\tPlastic\t",
        });
        // The output file takes the library's name and is written under Materials in the test
        // assembly's folder.
        string mtl = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Materials", name + ".mtl");
        try
        {
            Assert.Equal(ErrorCode.Success, RunMain(lib));

            Assert.True(File.Exists(mtl), "no library " + mtl);
            var records = File.ReadAllLines(mtl).Select(l => l.Split('\t')).ToArray();
            Assert.Equal(new[] { "Steel|Metal", "Plastic|Plastic" }, records.Where(r => r[0] == "material").Select(r => r[1] + "|" + r[2]));
            // Finds the single matprop record for that material and property and parses its value
            // from column 3 with the invariant culture.
            double Prop(string material, string property) => double.Parse(records.Single(r => r[0] == "matprop" && r[1] == material && r[2] == property)[3], CultureInfo.InvariantCulture);
            string[] names = { "Density", "Coef. of Thermal Exp", "Thermal Conductivity", "Specific Heat", "Modulus of Elasticity", "Poisson's Ratio", "Yield Stress", "Ultimate Stress", "Elongation" };
            // The library values come back scaled: 12 becomes 12e-6, 0.46 becomes 460, 210 becomes
            // 210000, 0.25 becomes 250 and 0.4 becomes 400, while density, conductivity and
            // Poisson's ratio stay the same and Elongation, which is absent from the library,
            // comes back as 0.
            AssertClose(new[] { 7850, 12e-6, 45, 460, 210000, 0.3, 250, 400, 0 }, names.Select(n => Prop("Steel", n)).ToArray());
            // Plastic names no physical asset: the values of the stand-in's generic asset PhysicalGen_103
            // (stubs/InventorApi/Libraries/Generic.adsklib), with the same factors.
            AssertClose(new[] { 1000, 10e-6, 50, 500, 100000, 0.3, 200, 300, 0 }, names.Select(n => Prop("Plastic", n)).ToArray());
        }
        finally
        {
            // Both files are deleted whether or not the asserts pass.
            File.Delete(lib);
            File.Delete(mtl);
        }
    }

    [Fact]
    public void ACommandLineRunIntoAnExistingLibraryStopsWithItsMessageAndImportsNothing()
    {
        string name = "inv_" + Guid.NewGuid().ToString("N");
        string lib = Path.Combine(Path.GetTempPath(), name + ".adsklib");
        string mtl = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Materials", name + ".mtl");
        // As its own process: the message of an existing file waits for a key, which a closed input answers at once.
        string Run()
        {
            // The child runs the current process's executable with the tool's assembly path before
            // the library path, so it uses the same runtime host as the tests.
            var start = new ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, "\"" + typeof(INVMATtoMtlConversion).Assembly.Location + "\" \"" + lib + "\"")
            {
                UseShellExecute = false,
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
            };
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (var p = Process.Start(start))
            {
                // Closing standard input gives the key wait an immediate end of input.
                p.StandardInput.Close();
                string output = p.StandardOutput.ReadToEnd();
                // Output is read to the end before waiting for exit, so a full output pipe cannot
                // block the child; the wait is capped at two minutes.
                Assert.True(p.WaitForExit(120000), "the migration did not end");
                return output;
            }
        }
        try
        {
            File.WriteAllLines(lib, new[] { "library\tOne\tONE-LIB", "material\tSteel\tMetal\t" });
            // The first run must create the library.
            Assert.Contains("successfully created", Run());
            string before = File.ReadAllText(mtl);
            // The second library has different content, so an unchanged output file shows that
            // nothing was imported.
            File.WriteAllLines(lib, new[] { "library\tOne\tONE-LIB", "material\tPlastic\tPlastic\t" });

            string output = Run();

            Assert.Contains("already exists", output);
            Assert.DoesNotContain("successfully created", output);
            Assert.Equal(before, File.ReadAllText(mtl));
        }
        finally
        {
            File.Delete(lib);
            File.Delete(mtl);
        }
    }

    [Fact]
    public void AnArgumentThatIsNoLibraryGivesInvalidArg()
    {
        // A file name without the .adsklib extension.
        Assert.Equal(ErrorCode.InvalidArg, RunMain("materials.txt"));
    }

    [Fact]
    public void AWritableOutputFolderCountsAsWritableWithoutAccessRules()
    {
        // The dialog asks this on every change of the output folder; outside Windows there are no access rules to read.
        Assert.True(INVMATtoMtlConversion.IsWriteable(new DirectoryInfo(Path.GetTempPath())));
    }

    private static void AssertClose(double[] expected, double[] actual)
    {
        Assert.Equal(expected.Length, actual.Length);
        // The tolerance is 1e-9 times the larger of 1 and the expected value: 210000 allows a
        // difference of 2.1e-4, while 12e-6 allows 1e-9.
        for (int i = 0; i < expected.Length; i++) Assert.True(Math.Abs(expected[i] - actual[i]) <= 1e-9 * Math.Max(1, Math.Abs(expected[i])), "value " + i + ": " + actual[i] + " instead of " + expected[i]);
    }
}
