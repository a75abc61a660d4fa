using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using SEHolePipeFromINV;
using Xunit;

// The dialog in this process, as Main opens it without arguments; closing it would end the process
// (Environment.Exit), so it is only hidden at the end.
public class DialogRunTests
{
    [Fact]
    public void RunPressedAgainMigratesAnewAndLeavesTheDatabasesOfTheFirstRunAsTheyWere()
    {
        string samples = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SEHolePipeFromINV.testdata");
        string first = Path.Combine(Path.GetTempPath(), "holes_" + Guid.NewGuid().ToString("N"));
        string second = Path.Combine(Path.GetTempPath(), "holes_" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(first);
        Directory.CreateDirectory(second);
        // the mapping dialog that opens after a run writes the host's translator settings
        string ini = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Preferences", "Translators", "Inventor2SE.ini");
        byte[] iniBefore = File.ReadAllBytes(ini);
        var form = new INVHoleDBUI_Form();
        T Field<T>(string name) => (T)typeof(INVHoleDBUI_Form).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
        // as a user: OK on the message that the migration is complete, OK on the hole table mapping
        var timer = new Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f != form && f.Visible).ToList()) f.Close();
        };
        timer.Start();
        DBUtils.bIsUIApplication = true;
        try
        {
            form.Show();
            Field<TextBox>("txt_INVHoleDBFile").Text = Path.Combine(samples, "Inventor");
            Field<TextBox>("txt_INVHoleDBMigFileLoc").Text = first;
            Field<TextBox>("txt_INVHoleInchTemp").Text = Path.Combine(samples, "ANSI Inch.xlsx");
            Field<TextBox>("txt_INVHoleMetricTemp").Text = Path.Combine(samples, "ISO Metric.xlsx");
            // as the pickers do once all four paths are there
            Field<Button>("btn_Run").Enabled = true;
            Field<Button>("btn_Run").PerformClick();
            string database = Path.Combine(first, "INV_ANSI Inch.xlsx");
            byte[] before = File.ReadAllBytes(database);

            // into the same folder: its databases existed before this run
            Field<Button>("btn_Run").PerformClick();
            Assert.Equal(before, File.ReadAllBytes(database));

            // into another folder: the same databases as the first run
            Field<TextBox>("txt_INVHoleDBMigFileLoc").Text = second;
            Field<Button>("btn_Run").PerformClick();
            Assert.Equal(Directory.GetFiles(first).Select(Path.GetFileName).OrderBy(n => n), Directory.GetFiles(second).Select(Path.GetFileName).OrderBy(n => n));
            Assert.Equal(11, Directory.GetFiles(second).Length);
        }
        finally
        {
            timer.Dispose();
            form.Hide();
            DBUtils.bIsUIApplication = false;
            File.WriteAllBytes(ini, iniBefore);
            Directory.Delete(first, true);
            Directory.Delete(second, true);
        }
    }
}
