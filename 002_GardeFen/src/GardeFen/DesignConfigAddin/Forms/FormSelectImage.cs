// The dialog of the assembly page's "add image files" item. Shows the image resources as
// thumbnails, lets files be added through the caller's
// callback and returns the chosen image.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Forms
{
    /// <summary>Picks an image out of a list of ImageBoxItems; "Add…" hands files to the caller.</summary>
    public class FormSelectImage : Form
    {
        internal readonly ListView lvImages = new ListView();
        internal readonly Button btnAdd = new Button();
        private readonly Button btnOk = new Button();
        private readonly Button btnCancel = new Button();
        /// <summary>
        /// Thumbnails are scaled to 64×64; each item's image index is its position in this list.
        /// </summary>
        private readonly ImageList _thumbs = new ImageList();
        /// <summary>
        /// Keeps every item that has been added, in order.
        /// </summary>
        private readonly List<ImageBoxItem> _items = new List<ImageBoxItem>();
        /// <summary>
        /// Turns chosen file paths into resources; while it is null the add button is disabled and
        /// AddFiles does nothing.
        /// </summary>
        private Func<IEnumerable<string>, List<FileResourceItem>> _addImages;
        private string _fileFilter = "Images|*.png;*.jpg;*.jpeg;*.gif;*.bmp|*.*|*.*";

        public FormSelectImage()
        {
            MinimizeBox = false;
            ShowInTaskbar = false;
            Size = new Size(480, 400);
            _thumbs.ImageSize = new Size(64, 64);
            _thumbs.ColorDepth = ColorDepth.Depth32Bit;
            lvImages.Dock = DockStyle.Fill;
            lvImages.View = View.LargeIcon;
            lvImages.LargeImageList = _thumbs;
            lvImages.MultiSelect = false;
            lvImages.HideSelection = false;
            lvImages.ShowItemToolTips = true;
            lvImages.DoubleClick += (s, e) => { if (lvImages.SelectedItems.Count > 0) DialogResult = DialogResult.OK; };
            var bottom = new FlowLayoutPanel { Dock = DockStyle.Bottom, FlowDirection = FlowDirection.RightToLeft, AutoSize = true };
            btnCancel.Text = CommonStrings.Cancel;
            btnCancel.DialogResult = DialogResult.Cancel;
            btnOk.Text = CommonStrings.OK;
            btnOk.DialogResult = DialogResult.OK;
            btnAdd.Text = "+";
            btnAdd.Click += BtnAdd_Click;
            bottom.Controls.Add(btnCancel);
            bottom.Controls.Add(btnOk);
            bottom.Controls.Add(btnAdd);
            Controls.Add(lvImages);
            Controls.Add(bottom);
            AcceptButton = btnOk;
            CancelButton = btnCancel;
        }

        private void AddItem(ImageBoxItem item)
        {
            _items.Add(item);
            // An item without an image keeps index -1 and is listed with no picture.
            int idx = -1;
            if (item.image != null)
            {
                _thumbs.Images.Add(item.image);
                idx = _thumbs.Images.Count - 1;
            }
            lvImages.Items.Add(new ListViewItem(item.text, idx) { Tag = item, ToolTipText = item.tooltip });
        }

        /// <summary>Files chosen here go to the caller's callback; the resources it returns join the list, the last one selected.</summary>
        internal void AddFiles(IEnumerable<string> files)
        {
            if (_addImages == null)
                return;
            // The callback decides which resources come back; a null result adds nothing.
            List<FileResourceItem> added = _addImages(files);
            if (added == null)
                return;
            ListViewItem last = null;
            foreach (FileResourceItem res in added)
            {
                Image img = null;
                try
                {
                    // A missing Content becomes an empty string, which yields no image. The
                    // decoded image is copied into a new Bitmap so it no longer depends on the
                    // stream closed by the using block.
                    using (var ms = new MemoryStream(Convert.FromBase64String(res.Content ?? "")))
                        img = new Bitmap(Image.FromStream(ms));
                }
                catch (Exception) { }
                AddItem(new ImageBoxItem { text = res.Name, image = img, tooltip = res.Source, tag = res });
                last = lvImages.Items[lvImages.Items.Count - 1];
            }
            if (last != null)
            {
                // Only the last added item ends up selected and scrolled into view.
                lvImages.SelectedItems.Clear();
                last.Selected = true;
                last.EnsureVisible();
            }
        }

        private void BtnAdd_Click(object sender, EventArgs e)
        {
            // Several files may be chosen at once, all handed to the callback in one call.
            using (var dlg = new OpenFileDialog { Multiselect = true, Filter = _fileFilter })
            {
                if (dlg.ShowDialog(this) == DialogResult.OK)
                    AddFiles(dlg.FileNames);
            }
        }

        /// <summary>
        /// Shows <paramref name="items"/> (the current one selected); OK sets <paramref name="selected"/>.
        /// <paramref name="addImages"/> turns added files into resources; <paramref name="fileFilter"/>
        /// (null: image files) is the file dialog's filter.
        /// </summary>
        public static DialogResult ShowSelectImageDialog(IWin32Window owner, Control center, Func<IEnumerable<string>, List<FileResourceItem>> addImages,
            string title, Font font, string fileFilter, List<ImageBoxItem> items, ref ImageBoxItem selected)
        {
            using (var frm = new FormSelectImage())
            {
                frm.Text = title;
                // The font applies only to the image list's captions.
                if (font != null)
                    frm.lvImages.Font = font;
                frm._addImages = addImages;
                frm.btnAdd.Enabled = addImages != null;
                if (!string.IsNullOrEmpty(fileFilter))
                    frm._fileFilter = fileFilter;
                foreach (ImageBoxItem item in items ?? new List<ImageBoxItem>())
                {
                    frm.AddItem(item);
                    // Preselection is by reference, so only the very object passed as selected is
                    // marked.
                    if (item == selected)
                        frm.lvImages.Items[frm.lvImages.Items.Count - 1].Selected = true;
                }
                frm.StartPosition = FormStartPosition.CenterParent;
                // The centering control serves as owner only when no owner is given.
                if (center != null && owner == null)
                    owner = center;
                DialogResult dr = frm.ShowDialog(owner);
                if (dr == DialogResult.OK)
                {
                    // OK with nothing selected is reported as Cancel, and selected keeps its old
                    // value.
                    if (frm.lvImages.SelectedItems.Count == 0)
                        return DialogResult.Cancel;
                    // The result is the item's Tag: either one of the items passed in or one
                    // created from added files.
                    selected = (ImageBoxItem)frm.lvImages.SelectedItems[0].Tag;
                }
                return dr;
            }
        }
    }
}
