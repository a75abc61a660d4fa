using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace DrawingCompare
{
    /// <summary>
    /// <see cref="ComboBox"/> representing available colors.
    /// </summary>
    public class ColorBox : ComboBox
    {
        /// <summary>
        /// Available default colors.
        /// </summary>
        private static List<DropDownItem> colors;

        /// <summary>
        /// Locked colors.
        /// </summary>
        private static Dictionary<string, string> lockedColors;

        /// <summary>
        /// Dialog for new color.
        /// </summary>
        private ColorDialog colorDialog;
        /// <summary>
        ///  Custom color count
        /// </summary>
        private static int customColorsCount;

        /// <summary>
        /// Previous selected color name
        /// </summary>
        private string m_previousColorName;

        /// <summary>
        /// Create new instance of <see cref="ColorBox"/>.
        /// </summary>
        public ColorBox()
        {
            colorDialog = new ColorDialog();
            DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            DropDownStyle = ComboBoxStyle.DropDownList;
            DrawItem += ColorBox_DrawItem;
            // Filled after the static palette is built, which ends with the "More Colors" entry.
            fillItems();
        }

        /// <summary>
        /// Add colors into static member <see cref="colors"/>.
        /// </summary>
        static ColorBox()
        {
            colors = new List<DropDownItem>();
            lockedColors = new Dictionary<string, string>();
            initColors();
        }

        /// <summary>
        /// Handler for <see cref="DrawItemEventArgs"/>.
        /// </summary>
        /// <param name="sender">Event sender.</param>
        /// <param name="e">Event args.</param>
        private void ColorBox_DrawItem(object sender, DrawItemEventArgs e)
        {
            e.DrawBackground();
            e.DrawFocusRectangle();

            // The index is checked against this box's own items, which may differ from the shared
            // list.
            if (e.Index >= 0 && e.Index < Items.Count)
            {
                var item = (DropDownItem)Items[e.Index];
                e.Graphics.DrawImage(item.Image, e.Bounds.Left, e.Bounds.Top - 1);

                using (var brush = new System.Drawing.SolidBrush(e.ForeColor))
                {
                    e.Graphics.DrawString(item.Value, e.Font, brush, e.Bounds.Left + item.Image.Width,
                        e.Bounds.Top + 2);
                }
            }
        }

        /// <summary>
        /// Handler for <see cref="ComboBox.SelectedIndexChanged"/> event.
        /// </summary>
        /// <param name="e">Event args.</param>
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            // Runs before the selection is stored, so picking a color held by another box reverts
            // this one.
            if (checkColorLocked())
            {
                resetToPreviousColor();
                return;
            }
            // If datasource is set, Items are of type DropDownItem, otherwise is of type String
            var selectedColorName = SelectedItem.ToString();
            if (selectedColorName.Equals(Properties.Resources.moreColors))
            {
                // Selecting "More Colors" raises this event twice; the static flag lets only one
                // pass open the dialog, and it is reset at the end of a full pass.
                if (sbFirstTime)
                {
                    sbFirstTime = false;
                    var res = colorDialog.ShowDialog();
                    // Named colors are reused by name; other OK results go through SetColor, which
                    // names them as numbered custom colors.
                    if (res == DialogResult.OK && colorDialog.Color.IsKnownColor)
                    {
                        var exist = colors.FirstOrDefault(c => c.Value == colorDialog.Color.Name);

                        if (exist != null)
                        {
                            Text = colorDialog.Color.Name;
                        }
                        else
                        {
                            var item = new DropDownItem(colorDialog.Color, colorDialog.Color.Name);

                            if (!CheckColorAlreadyExist(item))
                            {
                                addColor(item, true);
                            }
                        }
                    }
                    else if (res != DialogResult.Cancel)
                    {
                        var color = Color.FromArgb(colorDialog.Color.A, colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B);
                        SetColor(color);
                    }
                    else
                    {
                        resetToPreviousColor();
                    }
                }
                else
                {
                    // When "More Colors" selected OnSelectedIndexChanged is called twice
                    // so we only let the second pass
                    return;
                }
            }

            // Assumes the selection is a palette item; the "More Colors" entry is a DropDownItem
            // too.
            m_previousColorName = (SelectedItem as DropDownItem).Value;
            lockedColors[this.Name] = m_previousColorName;
            base.OnSelectedIndexChanged(e);

            sbFirstTime = true;
        }

        public bool CheckColorAlreadyExist(DropDownItem item)
        {
            return this.Items.Cast<DropDownItem>().Contains(item);
        }

        /// <summary>
        /// Chnage selected color.
        /// </summary>
        /// <param name="color">Color from palette.</param>
        public void SetColor(Color color)
        {
            // Compared channel by channel, because a named and an unnamed Color with the same ARGB
            // are not equal.
            var item = colors.FirstOrDefault(c => c.Color.A == color.A && c.Color.B == color.B
                                                  && c.Color.G == color.G && c.Color.R == color.R);

            if (item == null)
                item = new DropDownItem(color, $"{Properties.Resources.customColor} {++customColorsCount}");
            if (Items.Contains(item))
                Text = item.Value;
            else
                addColor(item, true);
        }

        /// <summary>
        /// Add new color into <see cref="ColorBox"/> before the last item.
        /// </summary>
        /// <param name="item">New color.</param>
        public void AddColor(DropDownItem item)
        {
            addColor(item, false);
        }

        public static void ClearLockedColors()
        {
            // A new dictionary is assigned rather than cleared, so boxes created later start with
            // no locks.
            lockedColors = new Dictionary<string, string>();
        }

        /// <summary>
        /// Init colors from the resource list.
        /// </summary>
        private static void initColors()
        {
#pragma warning disable CS0436 // Type conflicts with imported type
            var colorsList = Properties.Resources.listColorNames;
#pragma warning restore CS0436 // Type conflicts with imported type
            foreach (var colorNameTuple in colorsList)
            {
                colors.Add(new DropDownItem(colorNameTuple.Item1, colorNameTuple.Item2));
            }

            // Add "More Colors..." item at the last index
            colors.Add(new DropDownItem(Properties.Resources.moreColors));
        }

        /// <summary>
        /// Reset color to the previous.
        /// </summary>
        private void resetToPreviousColor()
        {
            Text = m_previousColorName;
        }

        /// <summary>
        /// Add new <see cref="Color"/> and make its selected if needed.
        /// </summary>
        /// <param name="item"></param>
        /// <param name="updateSelectedIndex">Make a new color selected.</param>
        private void addColor(DropDownItem item, bool updateSelectedIndex)
        {
            // Inserted before the last item so "More Colors" stays at the end.
            Items.Insert(Items.Count - 1, item);
            if (!colors.Contains(item))
            {
                colors.Insert(colors.Count - 1, item);
            }

            if (updateSelectedIndex)
            {
                // Selects the new item.
                SelectedIndex = Items.IndexOf(item);
            }
        }

        private static bool sbFirstTime = true;
        /// <summary>
        /// Fill colors in the <see cref="ColorBox"/>
        /// </summary>
        private void fillItems()
        {
            Items.AddRange(colors.ToArray());
        }

        /// <summary>
        /// Check if the currently selected color is locked.
        /// </summary>
        /// <returns><c>true</c> selected color is locked.</returns>
        private bool checkColorLocked()
        {
            // Also matches this box's own entry if Text still equals the color it already holds.
            return lockedColors.Where(v => v.Value == Text).Count() > 0;
        }
    }
}
