/*
 * Owner-draws a ListBox whose rows can show an image from an ImageList beside their text.
 * GListBoxItem pairs a text with an image index, where -1 means no image. OnDrawItem draws the
 * image at the row's left edge and shifts the text right by the image width. Rows that can't be
 * drawn this way fall into the catch block and are drawn as plain text. That covers items that are
 * not GListBoxItem, a missing ImageList and an index of -1.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

public class GListBoxItem
{
    private string _myText;
    private int _myImageIndex;

    public string Text
    {
        get { return _myText; }
        set { _myText = value; }
    }

    public int ImageIndex
    {
        get { return _myImageIndex; }
        set { _myImageIndex = value; }
    }

    public GListBoxItem(string text, int index)
    {
        _myText = text;
        _myImageIndex = index;
    }

    /// <summary>
    /// The -1 index is what OnDrawItem checks to skip drawing an image.
    /// </summary>
    public GListBoxItem(string text) : this(text, -1)
    {
    }

    public GListBoxItem() : this("")
    {
    }

    /// <summary>
    /// The catch path in OnDrawItem draws ToString(), so a GListBoxItem still shows its text there.
    /// </summary>
    public override string ToString()
    {
        return _myText;
    }
}

public class GListBox : ListBox
{
    private ImageList _myImageList;

    public System.Windows.Forms.ImageList ImageList
    {
        get { return _myImageList; }
        set { _myImageList = value; }
    }

    public GListBox()
    {
        // OwnerDrawFixed makes the ListBox call OnDrawItem for every row, with all rows the same
        // height.
        this.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
    }

    protected override void OnDrawItem(System.Windows.Forms.DrawItemEventArgs e)
    {
        e.DrawBackground();
        e.DrawFocusRectangle();

        GListBoxItem item;
        Rectangle bounds = e.Bounds;
        // With no ImageList the text offset is zero; an item with an image index then makes the
        // Draw call throw, and the catch draws the row as text.
        Size imageSize = _myImageList != null ? _myImageList.ImageSize : Size.Empty;

        try
        {
            // A non-GListBoxItem throws InvalidCastException here, and e.Index of -1 throws on
            // Items; both land in the catch.
            item = ((GListBoxItem) this.Items[e.Index]);
            if (item.ImageIndex != -1)
            {
                _myImageList.Draw(e.Graphics, bounds.Left, bounds.Top, item.ImageIndex);
                // Example: with 16x16 images and bounds.Left 0, the image fills x 0–15 and the
                // text starts at x 16.
                e.Graphics.DrawString(item.Text, e.Font,
                                      new SolidBrush(e.ForeColor), (bounds.Left + imageSize.Width), (bounds.Top));
            }
            else
            {
                e.Graphics.DrawString(item.Text, e.Font,
                                      new SolidBrush(e.ForeColor), bounds.Left, bounds.Top);
            }
        }
        catch
        {
            // An index of -1 means there is no item to draw, so the control's own Text is drawn
            // instead.
            if (e.Index != -1)
            {
                e.Graphics.DrawString(this.Items[e.Index].ToString(), e.Font,
                                      new SolidBrush(e.ForeColor), bounds.Left, bounds.Top);
            }
            else
            {
                e.Graphics.DrawString(this.Text, e.Font,
                                      new SolidBrush(e.ForeColor), bounds.Left, bounds.Top);
            }
        }
        base.OnDrawItem(e);
    }
}
