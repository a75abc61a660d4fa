/*
 * Drives DrawingCompareForm as a user would: it reaches the form's private controls through
 * reflection and answers its file dialogs with ClickAndAnswer. The first test compares two drafts,
 * changes a display colour, saves the comparison and reopens it. The second writes three bitmaps
 * containing colours outside the colour boxes' list and reopens them. Each instance has its own
 * host application and temporary folder, both removed in Dispose.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DrawingCompare;
using Xunit;

public class SavedComparisonTests : IDisposable
{
    readonly SolidEdgeHost.Application app = new SolidEdgeHost.Application();
    readonly string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());

    public SavedComparisonTests() => Directory.CreateDirectory(folder);

    public void Dispose()
    {
        app.Quit();
        Directory.Delete(folder, true);
    }

    /// <summary>
    /// GetField returns null for an unknown name, so a misspelt control name fails here with a
    /// NullReferenceException.
    /// </summary>
    static T Field<T>(object form, string name) =>
        (T)form.GetType().GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);

    /// <summary>
    /// Clicks a button that opens a modal file dialog, and answers the dialog as a user does: types
    /// the path into it and presses its accept button (from a timer running in the dialog's loop).
    /// </summary>
    internal static void ClickAndAnswer(Button button, string path)
    {
        // A WinForms timer ticks on the UI thread, and the modal dialog's own message loop keeps
        // it ticking while PerformClick is blocked inside the dialog.
        var timer = new Timer { Interval = 100 };
        timer.Tick += (s, e) =>
        {
            // Picks the most recently opened visible modal form that has an accept button, which
            // is the file dialog.
            var dialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.AcceptButton != null && f.Visible);
            var name = dialog?.Controls.OfType<ComboBox>().FirstOrDefault(c => c.DropDownStyle == ComboBoxStyle.DropDown);
            // If the dialog or its name box is not up yet, the next tick tries again.
            if (name == null) return;
            // The timer stops before answering, so the dialog is answered only once.
            timer.Stop();
            name.Text = path;
            ((Button)dialog.AcceptButton).PerformClick();
        };
        timer.Start();
        button.PerformClick();
        // PerformClick returns only after the dialog is closed, so the timer has finished its work
        // by now.
        timer.Dispose();
    }

    [Fact]
    public void SavedComparisonReopensWithItsColours()
    {
        string saved = Path.Combine(folder, "bracket.bmp");
        using (var form = new DrawingCompareForm(app))
        {
            form.Show();
            ClickAndAnswer(Field<Button>(form, "btn_firstFileOpenBrowse"), DrawingCompareManagerTests.Data("Original.dft"));
            ClickAndAnswer(Field<Button>(form, "btn_secondFileOpenBrowse"), DrawingCompareManagerTests.Data("Revised.dft"));
            Field<ComboBox>(form, "cmb_firstFileSheets").SelectedItem = "Sheet1";
            Field<Button>(form, "btn_Compare").PerformClick();
            Assert.Contains("%", Field<Label>(form, "lbl_DifferentPixels").Text);
            // Only the first colour is changed before saving; the second stays at its default, and
            // both are checked after reopening.
            Field<ColorBox>(form, "cmb_FirstFileDisplayColor").Text = Properties.Red;

            // Saving to bracket.bmp is expected to write _diff, _original and _new bitmaps beside
            // that name, as the checks below require.
            ClickAndAnswer(Field<Button>(form, "btn_Save"), saved);
            form.Close();
        }
        string diff = Path.Combine(folder, "bracket_diff.bmp");
        Assert.True(File.Exists(diff));
        Assert.True(File.Exists(Path.Combine(folder, "bracket_original.bmp")));
        Assert.True(File.Exists(Path.Combine(folder, "bracket_new.bmp")));

        using (var form = new DrawingCompareForm(app))
        {
            form.Show();
            // Only the _diff file is chosen; the two previews must still be filled, from the
            // sibling files.
            ClickAndAnswer(Field<Button>(form, "btn_OpenExistingComparison"), diff);

            // The path box shows only the file name, not the folder.
            Assert.Equal("bracket_diff.bmp", Field<TextBox>(form, "edt_ExFileOpenPath").Text);
            var image = Field<ImageBox>(form, "imageBox_DifferencePreview").UserImage;
            using (var file = new System.Drawing.Bitmap(diff))
                Assert.Equal(file.Size, image.Size);
            Assert.NotNull(Field<ImageBox>(form, "imageBox_FirstFilePreview").UserImage);
            Assert.NotNull(Field<ImageBox>(form, "imageBox_SecondFilePreview").UserImage);
            Assert.Equal(Properties.Red, Field<ColorBox>(form, "cmb_FirstFileDisplayColor").Text);
            Assert.Equal(Properties.Blue, Field<ColorBox>(form, "cmb_SecondFileDisplayColor").Text);
            form.Close();
        }
    }

    [Fact]
    public void SavedComparisonReopensWithColoursOutsideThePalette()
    {
        // Colours taken neither from the palette nor from the white background, so the form has to
        // add them as new items.
        var first = System.Drawing.Color.FromArgb(12, 34, 56);
        var second = System.Drawing.Color.FromArgb(65, 43, 21);
        foreach (string suffix in new[] { "original", "new", "diff" })
            using (var bmp = new System.Drawing.Bitmap(20, 20))
            {
                // Every one of the three files gets the same pixels in its bottom-right corner:
                // the first colour, the second colour and then white.
                bmp.SetPixel(19, 19, first);
                bmp.SetPixel(19, 18, second);
                bmp.SetPixel(19, 17, System.Drawing.Color.White);
                bmp.Save(Path.Combine(folder, "custom_" + suffix + ".bmp"), System.Drawing.Imaging.ImageFormat.Bmp);
            }

        using (var form = new DrawingCompareForm(app))
        {
            form.Show();
            ClickAndAnswer(Field<Button>(form, "btn_OpenExistingComparison"), Path.Combine(folder, "custom_diff.bmp"));

            Assert.Equal(first.ToArgb(), ((DropDownItem)Field<ColorBox>(form, "cmb_FirstFileDisplayColor").SelectedItem).Color.ToArgb());
            Assert.Equal(second.ToArgb(), ((DropDownItem)Field<ColorBox>(form, "cmb_SecondFileDisplayColor").SelectedItem).Color.ToArgb());
            form.Close();
        }
    }

    /// <summary>
    /// The colour names that the ColorBox text is set to and compared against.
    /// </summary>
    static class Properties
    {
        public const string Red = "Red";
        public const string Blue = "Blue";
    }
}
