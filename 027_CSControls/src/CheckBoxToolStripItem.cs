/*
 * Hosts a CheckBox inside a transparent FlowLayoutPanel so it can sit on a ToolStrip or
 * StatusStrip. Checked and Text read and write the check box directly. The check box's
 * CheckedChanged is re-raised as this item's CheckedChanged. That forwarding is attached when the
 * host subscribes to control events and removed when it unsubscribes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;

   [ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.ToolStrip | ToolStripItemDesignerAvailability.StatusStrip)]
   public class CheckBoxToolStripItem : ToolStripControlHost
   {
      private readonly FlowLayoutPanel controlPanel;
      public event EventHandler CheckedChanged;
      private readonly CheckBox chk = new CheckBox();

      public CheckBoxToolStripItem() : base(new FlowLayoutPanel())
      {
         // Control is the FlowLayoutPanel handed to the base constructor; the cast keeps a typed
         // reference to it.
         controlPanel = (FlowLayoutPanel) Control;

         controlPanel.BackColor = Color.Transparent;

         // AutoSize lets the check box grow with its text so the flow panel lays it out at its
         // natural size.
         chk.AutoSize = true;
         controlPanel.Controls.Add(chk);

      }

      public bool Checked
      {
         get { return chk.Checked; }
         set { chk.Checked = value; }
      }

      public override string Text
      {
         get { return chk.Text; }
         set { chk.Text = value; }
      }

      protected override void OnSubscribeControlEvents(Control control)
      {
         base.OnSubscribeControlEvents(control);

         // The control argument is the panel, not the check box, so the check box's own event is
         // hooked here explicitly.
         chk.CheckedChanged += InternalCheckedChanged;
      }
      protected override void OnUnsubscribeControlEvents(Control control)
      {
         base.OnUnsubscribeControlEvents(control);

         chk.CheckedChanged -= InternalCheckedChanged;
      }
      private void InternalCheckedChanged(Object sender, EventArgs e)
      {
         // Subscribers receive the CheckBox as sender, not this ToolStrip item.
         CheckedChanged?.Invoke(sender, e);
      }
      protected virtual void OnCheckedChanged(EventArgs e)
      {
         if (CheckedChanged != null)
         {
            CheckedChanged(chk, e);
         }
      }
   }
