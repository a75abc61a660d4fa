/*
 * Exposes a COM-visible object whose public methods take calls from the web form's script and pass
 * form events back to .NET code. It holds a dictionary of field states keyed by field name, which
 * the host can replace with SetFormState: initvalue reads from it, and addvalue and fieldchanged
 * write current values into it. The fieldchanged, submit, button and link calls each hand a new
 * event-args object to a constructor callback, run on a task. Dispose clears and drops the
 * dictionary, and the methods that need it then return early.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using Microsoft.Web.WebView2.Core;


namespace GardeFen.DesignConfigAddin.Web
{
	/// <summary>
	/// Wrapper class for communicating with the web form.
	/// </summary>
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class JavaScriptReceiverProxy : IDisposable
	{
		readonly private Action<WebBrowserSubmitEventArgs> _onSubmit = null;
		readonly private Action<WebBrowserChangeEventArgs> _onChange = null;
		readonly private Action<WebBrowserButtonEventArgs> _onButton = null;
		/// <summary>
		/// This is null after Dispose, or after SetFormState is given null, so every method that
		/// reads it checks for null first.
		/// </summary>
		private Dictionary<string, WebFormFieldState> _formState;

		public JavaScriptReceiverProxy(
				Action<WebBrowserSubmitEventArgs> onSubmit,
				Action<WebBrowserChangeEventArgs> onChange,
				Action<WebBrowserButtonEventArgs> onButton) {
			_onSubmit = onSubmit;
			_onChange = onChange;
			_onButton = onButton;
			_formState = new Dictionary<string, WebFormFieldState>();
		}

		/// <summary>
		/// Only the reference is stored, so later addvalue and fieldchanged calls change the
		/// caller's own field-state objects.
		/// </summary>
		public void SetFormState(Dictionary<string, WebFormFieldState> formState) {
			_formState = formState;
		}

		public Dictionary<string, WebFormFieldState> FormState {
			get {
				return _formState;
			}
		}

		public void action(string act) {
			if (string.IsNullOrEmpty(act)) return;

			switch (act.ToUpperInvariant()) {
				case "BEFORE_FORM_INIT": break;
				case "AFTER_FORM_INIT": break;
				case "BEFORE_FORM_SUBMIT": break;
				case "AFTER_FORM_SUBMIT": break;
			}
		}

		public string initvalue(string fieldname) {
			if (_formState == null) return null;
			if (!_formState.ContainsKey(fieldname)) return null;

			var f = _formState[fieldname];
			string res = f.InitialValue;
			// For the script, numeric fields have commas turned into dots, so "1,5" becomes "1.5",
			// and booleans are lower-cased, so "True" becomes "true".
			if (DataModelExt.IsNumericDataType(f.field)) {
				res = res.Replace(",", ".");
			}
			if (f.field.DataType == InputField.EFieldDataType.boolean) {
				res = res.ToLower();
			}
			return res;
		}

		public void addvalue(string field, string value) {
			if (_formState == null) return;
			if (!_formState.ContainsKey(field)) return;

			_formState[field].CurrentValue = value;
		}

		public void fieldchanged(string field, string value) {
			if (_formState == null) return;

			// An unknown field still raises the change callback, with an empty old value and
			// nothing stored.
			var oldValue = "";
			var newValue = value; 
			if (_formState.ContainsKey(field)) {
				oldValue = _formState[field].CurrentValue;
				_formState[field].CurrentValue = value;
			}

			if (_onChange != null) {
				// The callback may run after this method returns and on another thread. The old
				// and new values are captured before the task starts.
				Task.Factory.StartNew(() => {
					var args = new WebBrowserChangeEventArgs(field, oldValue, newValue);
					_onChange(args);
				});
			}
		}

		public void submit(string button) {
			if (_formState == null) return;

			if (_onSubmit != null) {
				Task.Factory.StartNew(() => {
					// _formState is read when the task runs, not when submit is called, so the
					// handler gets the live dictionary rather than a snapshot.
					var args = new WebBrowserSubmitEventArgs(button, _formState);
					_onSubmit(args);
				});
			}
		}

		public void button(string button) {
			if (_onButton != null) {
				Task.Factory.StartNew(() => {
					var args = new WebBrowserButtonEventArgs(button);
					_onButton(args);
				});
			}
		}

		public void link(string linkID) {
			if (_onButton != null) {
				// Links use the button callback, so a link ID arrives in the Button property, just
				// as a button name does.
				Task.Factory.StartNew(() => {
					var args = new WebBrowserButtonEventArgs(linkID);
					_onButton(args);
				});
			}
		}

		#region IDisposable Support
		private bool disposedValue = false; // To detect redundant calls

		protected virtual void Dispose(bool disposing) {
			if (!disposedValue) {
				if (disposing) {
					if (_formState != null) _formState.Clear();
					_formState = null;
				}

				disposedValue = true;
			}
		}

		// This code added to correctly implement the disposable pattern.
		public void Dispose() {
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		#endregion
	}
}
