// The add-in's own controls.
namespace GardeFen.DesignConfigAddin.Controls
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    /// <summary>A text box with a small button at its right end (e.g. to open the expression editor).</summary>
    [DefaultEvent("ButtonClick")]
    public class TextBoxWithButton : UserControl
    {
        /// <summary>
        /// The text box has no border of its own because the user control draws the single frame
        /// around both children.
        /// </summary>
        private readonly TextBox _textBox = new TextBox { BorderStyle = BorderStyle.None };
        /// <summary>
        /// The button stays out of the tab order, so tabbing into the control lands only on the
        /// text.
        /// </summary>
        private readonly Button _button = new Button { FlatStyle = FlatStyle.Flat, TabStop = false, Dock = DockStyle.Right, Width = 22 };
        private readonly ToolTip _toolTip = new ToolTip();
        private string _buttonTooltip = "";
        private bool _useImageTooltip = true;

        public event EventHandler<EventArgs> ButtonClick;

        public TextBoxWithButton()
        {
            BorderStyle = BorderStyle.FixedSingle;
            BackColor = SystemColors.Window;
            _button.FlatAppearance.BorderSize = 0;
            _textBox.Dock = DockStyle.Fill;
            // The text box is added first, so it is first in the z-order and is docked last. Its
            // Fill then takes only the room left after the button docks right. In the other order
            // the text box would cover the button.
            Controls.Add(_textBox);
            Controls.Add(_button);
            Size = new Size(150, 22);
            // The button's click is raised again as ButtonClick, with the composite control as
            // sender.
            _button.Click += (s, e) => ButtonClick?.Invoke(this, EventArgs.Empty);
            // The inner text box's events are forwarded, so handlers attached to the composite
            // control see typing, keys, validation and leaving.
            _textBox.TextChanged += (s, e) => OnTextChanged(e);
            _textBox.KeyDown += (s, e) => OnKeyDown(e);
            _textBox.KeyPress += (s, e) => OnKeyPress(e);
            _textBox.Validating += (s, e) => OnValidating(e);
            _textBox.Leave += (s, e) => OnLeave(e);
        }

        /// <summary>The inner text box (for callers that select or scroll its text).</summary>
        public TextBox TextBox => _textBox;

        /// <summary>
        /// UserControl hides Text from the designer by default; these attributes show it again, and
        /// the value lives in the inner text box.
        /// </summary>
        [Browsable(true), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public override string Text
        {
            get => _textBox.Text;
            set => _textBox.Text = value;
        }

        public bool ReadOnly
        {
            get => _textBox.ReadOnly;
            set => _textBox.ReadOnly = value;
        }

        public bool Multiline
        {
            get => _textBox.Multiline;
            set
            {
                _textBox.Multiline = value;
                // A multiline box gets a vertical scroll bar, and a single-line box gets none.
                _textBox.ScrollBars = value ? ScrollBars.Vertical : ScrollBars.None;
            }
        }

        public bool ButtonEnabled
        {
            get => _button.Enabled;
            set => _button.Enabled = value;
        }

        public bool ButtonVisible
        {
            get => _button.Visible;
            set => _button.Visible = value;
        }

        public Image ButtonImage
        {
            get => _button.Image;
            set => _button.Image = value;
        }

        public string ButtonTooltip
        {
            get => _buttonTooltip;
            set
            {
                // A null tooltip is stored as an empty string.
                _buttonTooltip = value ?? "";
                UpdateTooltip();
            }
        }

        /// <summary>When set, the button shows its tooltip; otherwise the text box shows its text as tooltip.</summary>
        public bool UseImageTooltip
        {
            get => _useImageTooltip;
            set
            {
                _useImageTooltip = value;
                UpdateTooltip();
            }
        }

        public override Color BackColor
        {
            get => base.BackColor;
            set
            {
                base.BackColor = value;
                // The colour is copied to both children so the borderless text box and the flat
                // button blend with the frame.
                if (_textBox != null) _textBox.BackColor = value;
                if (_button != null) _button.BackColor = value;
            }
        }

        public override Color ForeColor
        {
            get => base.ForeColor;
            set
            {
                base.ForeColor = value;
                // Only the text box takes the fore colour; the button keeps its own.
                if (_textBox != null) _textBox.ForeColor = value;
            }
        }

        private void UpdateTooltip()
        {
            // The tooltip text appears on exactly one child: on the button when UseImageTooltip is
            // set, otherwise on the text box. The other child's tooltip is cleared.
            _toolTip.SetToolTip(_button, _useImageTooltip ? _buttonTooltip : "");
            _toolTip.SetToolTip(_textBox, _useImageTooltip ? "" : _buttonTooltip);
        }

        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);
            // Entering the composite control moves focus to the inner text box, so keystrokes go
            // there.
            _textBox.Focus();
        }
    }

    /// <summary>A combo box that draws its items as plain text, without the focus frame.</summary>
    public class ComboBoxClean : ComboBox
    {
        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            // A negative index has no item to draw, so default drawing is used.
            if (e.Index < 0)
            {
                base.OnDrawItem(e);
                return;
            }
            // The highlight is drawn only in the drop-down list, not in the edit portion, which
            // carries the ComboBoxEdit flag.
            bool selected = (e.State & DrawItemState.Selected) != 0 && (e.State & DrawItemState.ComboBoxEdit) == 0;
            using (var back = new SolidBrush(selected ? SystemColors.Highlight : BackColor))
                e.Graphics.FillRectangle(back, e.Bounds);
            // NoPrefix makes an '&' in an item show literally instead of as a mnemonic underline.
            TextRenderer.DrawText(e.Graphics, GetItemText(Items[e.Index]), Font, e.Bounds, selected ? SystemColors.HighlightText : ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.NoPrefix);
            base.OnDrawItem(e);
        }
    }

    /// <summary>A checked list box whose disabled items are drawn grey and can't be checked or unchecked.</summary>
    public class CheckedListBoxDisabledItems : CheckedListBox
    {
        /// <summary>
        /// The set holds item positions as passed in, not the items themselves.
        /// </summary>
        private readonly System.Collections.Generic.HashSet<int> _disabled = new System.Collections.Generic.HashSet<int>();

        public void DisableItem(int index) => _disabled.Add(index);

        public void EnableItem(int index) => _disabled.Remove(index);

        public bool IsItemDisabled(int index) => _disabled.Contains(index);

        protected override void OnItemCheck(ItemCheckEventArgs ice)
        {
            // Resetting NewValue to CurrentValue cancels the change before the base class raises
            // ItemCheck to handlers.
            if (_disabled.Contains(ice.Index)) ice.NewValue = ice.CurrentValue;
            base.OnItemCheck(ice);
        }

        protected override void OnDrawItem(DrawItemEventArgs e)
        {
            if (e.Index >= 0 && _disabled.Contains(e.Index))
            {
                // The item is redrawn in the Disabled state with grey text, dropping any selection
                // or focus state.
                var args = new DrawItemEventArgs(e.Graphics, e.Font, e.Bounds, e.Index, DrawItemState.Disabled, SystemColors.GrayText, BackColor);
                base.OnDrawItem(args);
                return;
            }
            base.OnDrawItem(e);
        }
    }

    public class TooltipImageEventArgs : EventArgs
    {
        public TooltipImageEventArgs(Control control)
        {
            Control = control;
        }

        public Control Control { get; }
        public Image Image { get; set; }
        public string Tooltip { get; set; }
    }

    /// <summary>A tooltip drawn by itself: a border and, when its getter gives one, an image above the text.</summary>
    public class CustomizedToolTip : ToolTip
    {
        /// <summary>
        /// The arguments of the latest popup; OnPopup fills them and OnDraw reads the same image
        /// and text.
        /// </summary>
        private TooltipImageEventArgs _current;

        public event EventHandler<TooltipImageEventArgs> TooltipImageGetter;

        public CustomizedToolTip()
        {
            // OwnerDraw must be on, or the Draw event never fires.
            OwnerDraw = true;
            Popup += OnPopup;
            Draw += OnDraw;
        }

        public CustomizedToolTip(IContainer container) : this()
        {
            container?.Add(this);
        }

        public bool AutoSize { get; set; } = true;
        public Size Size { get; set; } = new Size(200, 60);
        public Color BorderColor { get; set; } = Color.Gray;

        private void OnPopup(object sender, PopupEventArgs e)
        {
            _current = new TooltipImageEventArgs(e.AssociatedControl);
            TooltipImageGetter?.Invoke(this, _current);
            // The text is taken in this order: the getter's Tooltip, then the tooltip set for the
            // control, then an empty string.
            var text = _current.Tooltip ?? GetToolTip(e.AssociatedControl) ?? "";
            var textSize = TextRenderer.MeasureText(text, SystemFonts.DefaultFont);
            // With AutoSize off, the fixed Size is used and neither the text nor the image affects
            // it.
            if (!AutoSize)
            {
                e.ToolTipSize = Size;
                return;
            }
            var image = _current.Image;
            // For example, a 120×15 text with a 32×32 image gives width max(120, 32) + 8 = 128 and
            // height 15 + 32 + 8 = 55.
            int width = Math.Max(textSize.Width, image?.Width ?? 0) + 8;
            int height = textSize.Height + (image?.Height ?? 0) + 8;
            e.ToolTipSize = new Size(width, height);
        }

        private void OnDraw(object sender, DrawToolTipEventArgs e)
        {
            e.DrawBackground();
            using (var pen = new Pen(BorderColor))
                e.Graphics.DrawRectangle(pen, new Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width - 1, e.Bounds.Height - 1));
            int y = 4;
            var image = _current?.Image;
            if (image != null)
            {
                e.Graphics.DrawImage(image, 4, y, image.Width, image.Height);
                // The text starts below the image, at y = 4 + image height, matching the height
                // added in OnPopup.
                y += image.Height;
            }
            // Unless the getter supplied text, the tooltip's own text for the control is drawn.
            var text = _current?.Tooltip ?? e.ToolTipText;
            TextRenderer.DrawText(e.Graphics, text, SystemFonts.DefaultFont, new Point(4, y), SystemColors.InfoText);
        }
    }
}
