using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using INVmat2SEMat;
using Xunit;

public class DialogTests
{
    [Fact]
    public void DialogRunAndOkEndTheProgramAfterOneMigration()
    {
        string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        Directory.CreateDirectory(folder);
        string lib = Path.Combine(folder, "Two.adsklib");
        File.WriteAllLines(lib, new[]
        {
            "library\tTwo Materials\tTWO-LIB",
            "material\tSteel\tMetal\t",
            "material\tPlastic\tPlastic\t",
        });
        T Field<T>(object form, string name) => (T)typeof(INVMATtoMtlConversion).GetField(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic).GetValue(form);
        int boxes = 0;
        bool clicked = false;
        var timer = new Timer { Interval = 100 };
        // As a user: fill in the library and the output folder, press Run, then OK on each message.
        timer.Tick += (s, e) =>
        {
            var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => !(f is INVMATtoMtlConversion) && f.Visible);
            if (box != null) { boxes++; box.Close(); return; }
            var form = Application.OpenForms.OfType<INVMATtoMtlConversion>().FirstOrDefault(f => f.Visible);
            if (form == null || clicked) return;
            clicked = true;
            Field<TextBox>(form, "txtboxInvFilePath").Text = lib;
            Field<TextBox>(form, "txtboxSEFilePath").Text = folder;
            form.BeginInvoke((Action)Field<Button>(form, "btRunExecute").PerformClick);
        };
        timer.Start();
        try
        {
            typeof(INVMATtoMtlConversion).Assembly.EntryPoint.Invoke(null, new object[] { new string[0] });

            Assert.Equal(new[] { "Steel", "Plastic" }, File.ReadAllLines(Path.Combine(folder, "Two.mtl")).Select(l => l.Split('\t')).Where(r => r[0] == "material").Select(r => r[1]));
            // only the message that the migration is complete: a second migration would ask to overwrite
            Assert.Equal(1, boxes);
        }
        finally
        {
            timer.Dispose();
            // the dialog's state stays in statics, which the other tests run Main with
            typeof(INVMATtoMtlConversion).GetField("bIsUIApplication", BindingFlags.Static | BindingFlags.NonPublic).SetValue(null, false);
            INVMATtoMtlConversion.mtlFilePath = "";
            Directory.Delete(folder, true);
        }
    }
}
