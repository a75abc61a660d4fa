/*
 * A borderless, combo-box-like list form with static helpers that build, show and dispose one
 * instance per call. Each helper sets up the columns (an explicit getter first, then an aspect
 * property name, and in the multi variants ToString as a last choice), fills the list through
 * FillValues, restores the saved size and location when a FormInfo is given, shows the form
 * modally, and reads the result only when it closed with OK. In single-select mode the OK/Cancel
 * panel is hidden and the form captures the mouse on load, so a mouse-up inside the form accepts
 * and a right-click outside cancels. Multi-select mode shows check boxes and buttons instead.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using BrightIdeasSoftware;

namespace GardeFen.DesignConfigAddin.Forms
{
	/// <summary>
	/// 이 폼으로 선택된 값의 텍스트 속성을 선택하는 간단한 폼. ComboBox처럼 보임
	/// </summary>
	public partial class FormValuePicker : Form
	{
		/// <summary>
		/// Load calls this outside multi-select mode so the form keeps receiving mouse input when
		/// the pointer is outside it.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SetCapture")]
		static extern nint SetCapture(long hWnd);

		[DllImport("user32.dll", EntryPoint = "ReleaseCapture")]
		static extern long ReleaseCapture();

		/// <summary>
		/// Second column, created for every instance but added to the list view only by
		/// ShowValuePickerMulti2Col.
		/// </summary>
		OLVColumn olvColumn2 = new OLVColumn();
		public ImageList imageList = new ImageList();
		/// <summary>
		/// When true, Load skips mouse capture and a mouse-up inside the form no longer accepts, so
		/// clicks can toggle check boxes.
		/// </summary>
		public bool MultiMode = false;

		public FormValuePicker()
		{
			InitializeComponent();
			if (GraphicUtil.IsHighDPI(this))
			{
				UIUtil.ChangeFontSize(this, 1f);
			}
		}

		/// <summary>
		/// A selected value whose type implements IList&lt;&gt; is taken as the set of checked
		/// rows, as the multi helpers pass a List&lt;T&gt;; anything else becomes the single
		/// selected row, and null leaves nothing preselected.
		/// </summary>
		private void FillValues(IEnumerable<object> values, object selected)
		{
			listViewValues.SetObjects(values);
			// 선택적으로 지정하는 값이 있으면

			// selected가 IList<>로 받아야 하는지 체크해서 처리함
			if (selected != null)
			{
				var isList = selected.GetType().GetInterfaces().Any(
					t => t.IsGenericType && t.GetGenericTypeDefinition() == typeof(IList<>));

				if (isList)
				{
					listViewValues.CheckedObjects = (IList)selected;
				}
				else
				{
					listViewValues.SelectedObject = selected;
				}
			}
		}

		/// <summary>
		/// OK is enabled only when at least one row is checked in multi mode, or a row is selected
		/// otherwise.
		/// </summary>
		private void UpdateUI(bool multisel)
		{
			if (multisel)
				btnOk.Enabled = listViewValues.CheckedIndices.Count > 0;
			else
				btnOk.Enabled = listViewValues.SelectedIndex >= 0;
		}

		/// <summary>
		/// Single-select picker: it closes with OK through a mouse-up inside the form, Return, or
		/// an OnDoubleClick callback that returns true, and returns default(T) for any other close.
		/// </summary>
		public static T ShowValuePicker<T>(IWin32Window owner, FormInfo forminfo, ImageList imgList, IList<T> values, T selected, string valueAspectName,
			string columnText,
			Func<T, string> OnIconKeyGetter, Func<T, string> OnValueStrGetter, Func<T, bool> OnDoubleClick, Action<T> OnSelectionChanged)
		{
			FormValuePicker form = new FormValuePicker();
			form.panelOkCancel.Visible = false;
			form.checkBoxOption.Visible = false;

			if (imgList != null)
			{
				form.imageList = imgList;
				form.listViewValues.SmallImageList = imgList;
			}
			form.olvColumn1.Text = columnText;
			if (OnIconKeyGetter != null)
			{
				form.olvColumn1.ImageGetter += (row) =>
				{
					return OnIconKeyGetter((T)row);
				};
			}
			if (OnValueStrGetter != null)
			{
				form.olvColumn1.AspectGetter += (row) =>
				{
					return OnValueStrGetter((T)row);
				};
			}
			else
			{
				form.olvColumn1.AspectName = valueAspectName;
			}

			if (OnSelectionChanged != null)
			{
				form.listViewValues.SelectionChanged += (sender, e) =>
				{
					var val = (T)form.listViewValues.SelectedObject;
					OnSelectionChanged(val);
				};
			}

			if (OnDoubleClick != null)
			{
				form.listViewValues.MouseDoubleClick += (sender, e) =>
				{
					var val = (T)form.listViewValues.SelectedObject;
					var close = OnDoubleClick(val);
					if (close) form.OK();
				};
			}
			form.FillValues(values.Cast<object>(), selected);

			if (forminfo != null) UIUtil.RestoreSizeAndLocation(form, forminfo);
			var result = form.ShowDialog(owner);
			if (forminfo != null) UIUtil.SaveSizeAndLocation(form, ref forminfo);
			// The parameter is reused as the return value, so the caller's initial choice is not
			// returned on cancel.
			selected = default(T);
			if (result == DialogResult.OK)
			{
				selected = (T)form.listViewValues.SelectedObject;
			}
			form.Dispose();
			return selected;
		}


		public static List<T> ShowValuePickerMulti<T>(IWin32Window owner, FormInfo formInfo, string formCaption, ImageList imgList, IList<T> values, List<T> selected, string valueAspectName,
			string columnText,
			Func<T, string> OnIconKeyGetter)
		{
			// An empty OptionName keeps the check box hidden, and dummy just receives the false
			// initial value.
			bool dummy;
			return ShowValuePickerMulti(owner, formInfo, formCaption, imgList, values, selected, valueAspectName, columnText, OnIconKeyGetter, null, null, null, String.Empty, false, out dummy);
		}

		public static List<T> ShowValuePickerMulti<T>(IWin32Window owner, FormInfo formInfo, string formCaption, ImageList imgList, IList<T> values, List<T> selected, string valueAspectName,
			string columnText,
			Func<T, string> OnIconKeyGetter, string OptionName, bool InitOptionValue, out bool OutOptionValue)
		{
			return ShowValuePickerMulti(owner, formInfo, formCaption, imgList, values, selected, valueAspectName, columnText, OnIconKeyGetter, null, null, null, OptionName, InitOptionValue, out OutOptionValue);
		}

		/// <summary>
		/// OutOptionValue starts as InitOptionValue and takes the check box state only when OK is
		/// pressed and an option name was given.
		/// </summary>
		public static List<T> ShowValuePickerMulti<T>(IWin32Window owner, FormInfo formInfo, string formCaption, ImageList imgList, IList<T> values, List<T> selected, string valueAspectName,
			string columnText,
			Func<T, string> OnIconKeyGetter,
			Func<T, string> OnValueStrGetter, Func<T, bool> OnDoubleClick,
			Action<T> OnSelectionChanged,
			string OptionName, bool InitOptionValue, out bool OutOptionValue)
		{
			FormValuePicker form = new FormValuePicker();
			form.checkBoxOption.Visible = !String.IsNullOrEmpty(OptionName);
			form.checkBoxOption.Text = OptionName;
			form.checkBoxOption.Checked = InitOptionValue;
			OutOptionValue = InitOptionValue;
			form.listViewValues.CheckBoxes = true;
			form.MultiMode = true;


			form.panelOkCancel.Visible = true;
			// With a caption the form becomes a sizable tool window placed at the pointer's X
			// minus 200 and at its Y.
			if (!String.IsNullOrEmpty(formCaption))
			{
				form.Text = formCaption;
				form.FormBorderStyle = FormBorderStyle.SizableToolWindow;
				form.StartPosition = FormStartPosition.Manual;
				form.DesktopLocation = new Point(Control.MousePosition.X - 200, Control.MousePosition.Y);
			}
			if (imgList != null)
			{
				form.imageList = imgList;
				form.listViewValues.SmallImageList = imgList;
			}
			// OK is disabled while no row is checked; preselected rows are counted at load and
			// each check change re-evaluates it.
			form.Load += (sernder, e) =>
			{
				form.UpdateUI(true);
			};
			form.listViewValues.ItemCheck += (sender, e) =>
			{
			};
			form.listViewValues.ItemChecked += (sender, e) =>
			{
				form.UpdateUI(true);
			};

			form.olvColumn1.Text = columnText;
			if (OnIconKeyGetter != null)
			{
				form.olvColumn1.ImageGetter += (row) =>
				{
					return OnIconKeyGetter((T)row);
				};
			}
			if (OnValueStrGetter != null)
			{
				form.olvColumn1.AspectGetter += (row) =>
				{
					return OnValueStrGetter((T)row);
				};
			}
			else
			{
				if (String.IsNullOrEmpty(valueAspectName))
				{
					form.olvColumn1.AspectGetter += (row) =>
					{
						return ((T)row).ToString();
					};
				}
				else
				{
					form.olvColumn1.AspectName = valueAspectName;
				}
			}
			if (OnSelectionChanged != null)
			{
				form.listViewValues.SelectionChanged += (sender, e) =>
				{
					var val = (T)form.listViewValues.SelectedObject;
					OnSelectionChanged(val);
				};
			}

			if (OnDoubleClick != null)
			{
				form.listViewValues.MouseDoubleClick += (sender, e) =>
				{
					var val = (T)form.listViewValues.SelectedObject;
					var close = OnDoubleClick(val);
					if (close) form.OK();
				};
			}

			form.FillValues(values.Cast<object>(), selected);

			if (formInfo != null) UIUtil.RestoreSizeAndLocation(form, formInfo);
			var result = form.ShowDialog(owner);
			if (formInfo != null) UIUtil.SaveSizeAndLocation(form, ref formInfo);
			// Cancel yields an empty list, not null.
			selected = new List<T>();
			if (result == DialogResult.OK)
			{
				selected = form.listViewValues.CheckedObjects.Cast<T>().ToList();
				if (!String.IsNullOrEmpty(OptionName)) OutOptionValue = form.checkBoxOption.Checked;
			}
			form.Dispose();
			return selected;
		}

		/// <summary>
		/// Multi-select picker with a second column that fills the remaining width while the first
		/// is sized to its content. Unlike ShowValuePickerMulti it has no option check box and
		/// never wires UpdateUI, so OK stays clickable with nothing checked and then returns an
		/// empty list.
		/// </summary>
		public static List<T> ShowValuePickerMulti2Col<T>(IWin32Window owner, FormInfo forminfo, string formCaption, ImageList imgList, IList<T> values, List<T> selected,
			string valueAspectName1, string columnText1,
			string valueAspectName2, string columnText2,
			Func<T, string> OnIconKeyGetter,
			Func<T, string> OnValueStrGetter1, Func<T, string> OnValueStrGetter2, Func<T, bool> OnDoubleClick,
			Action<T> OnSelectionChanged)
		{
			FormValuePicker form = new FormValuePicker();
			form.olvColumn1.FillsFreeSpace = false;
			form.olvColumn2.FillsFreeSpace = true;
			form.olvColumn2.IsEditable = false;
			form.listViewValues.Columns.Add(form.olvColumn2);
			form.listViewValues.AllColumns.Add(form.olvColumn2);
			form.listViewValues.CheckBoxes = true;
			form.MultiMode = true;
			form.panelOkCancel.Visible = true;
			if (!String.IsNullOrEmpty(formCaption))
			{
				form.Text = formCaption;
			}

			// Without a FormInfo the form opens as a tool window up and to the left of the
			// pointer, at X minus 600 and Y minus 250.
			if (forminfo == null)
			{
				form.FormBorderStyle = FormBorderStyle.SizableToolWindow;
				form.StartPosition = FormStartPosition.Manual;
				form.DesktopLocation = new Point(Control.MousePosition.X - 600, Control.MousePosition.Y - 250);
			}
			if (imgList != null)
			{
				form.imageList = imgList;
				form.listViewValues.SmallImageList = imgList;
			}
			form.olvColumn1.Text = columnText1;
			form.olvColumn2.Text = columnText2;

			if (OnIconKeyGetter != null)
			{
				form.olvColumn1.ImageGetter += (row) =>
				{
					return OnIconKeyGetter((T)row);
				};
			}
			if (OnValueStrGetter1 != null)
			{
				form.olvColumn1.AspectGetter += (row) =>
				{
					return OnValueStrGetter1((T)row);
				};
			}
			else
			{
				if (String.IsNullOrEmpty(valueAspectName1))
				{
					form.olvColumn1.AspectGetter += (row) =>
					{
						return ((T)row).ToString();
					};
				}
				else
				{
					form.olvColumn1.AspectName = valueAspectName1;
				}
			}
			if (OnValueStrGetter2 != null)
			{
				form.olvColumn2.AspectGetter += (row) =>
				{
					return OnValueStrGetter2((T)row);
				};
			}
			else
			{
				if (String.IsNullOrEmpty(valueAspectName2))
				{
					form.olvColumn2.AspectGetter += (row) =>
					{
						return ((T)row).ToString();
					};
				}
				else
				{
					form.olvColumn2.AspectName = valueAspectName2;
				}
			}

			if (OnSelectionChanged != null)
			{
				form.listViewValues.SelectionChanged += (sender, e) =>
				{
					var val = (T)form.listViewValues.SelectedObject;
					OnSelectionChanged(val);
				};
			}

			if (OnDoubleClick != null)
			{
				form.listViewValues.MouseDoubleClick += (sender, e) =>
				{
					var val = (T)form.listViewValues.SelectedObject;
					var close = OnDoubleClick(val);
					if (close) form.OK();
				};
			}


			form.FillValues(values.Cast<object>(), selected);
			// Sized after FillValues so the widest loaded value sets the width, plus 10 pixels of
			// slack.
			form.olvColumn1.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent);
			form.olvColumn1.Width += 10;

			if (forminfo != null) UIUtil.RestoreSizeAndLocation(form, forminfo);
			var result = form.ShowDialog(owner);
			if (forminfo != null) UIUtil.SaveSizeAndLocation(form, ref forminfo);
			// Any close other than OK returns null; FormTagSelector.ShowModal reads null as
			// cancel.
			selected = null;
			if (result == DialogResult.OK)
			{
				selected = form.listViewValues.CheckedObjects.Cast<T>().ToList();
			}
			form.Dispose();
			return selected;

		}

		/// <summary>
		/// Setting DialogResult on a modal form ends ShowDialog with that result; the helpers read
		/// the selection only for OK.
		/// </summary>
		void OK()
		{
			DialogResult = DialogResult.OK;
			Close();
		}
		void CANCEL()
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		/// <summary>
		/// Return accepts in both modes, so in multi mode it returns the currently checked rows.
		/// </summary>
		private void FormValuePicker_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				CANCEL();
			}

			if (e.KeyCode == Keys.Return)
			{
				OK();
			}
		}

		/// <summary>
		/// Leaving the form closes it as a cancel, so the picker dismisses itself like a dropdown.
		/// </summary>
		private void FormValuePicker_Leave(object sender, EventArgs e)
		{
			CANCEL();
		}

		/// <summary>
		/// The pointer is tested against the form's client area in screen coordinates, since the
		/// click may have ended outside the form. Inside, single mode accepts the current selection
		/// and multi mode ignores the click; outside, only the right button cancels.
		/// </summary>
		private void listViewValues_MouseUp(object sender, MouseEventArgs e)
		{
			if (this.RectangleToScreen(this.ClientRectangle).Contains(Cursor.Position))
			{
				if (MultiMode) return;
				OK();
				return;
			}

			if (e.Button == MouseButtons.Right)
			{
				CANCEL();
			}
		}

		private void FormValuePicker_Load(object sender, EventArgs e)
		{
			if (MultiMode) return;
			SetCapture(this.Handle.ToInt32());
		}

		private void FormValuePicker_FormClosing(object sender, FormClosingEventArgs e)
		{
			if (e.CloseReason == CloseReason.UserClosing)
			{
			}
		}

		private void btnOk_Click(object sender, EventArgs e)
		{
			OK();
		}

		private void btnCancel_Click(object sender, EventArgs e)
		{
			CANCEL();
		}
	}
}
