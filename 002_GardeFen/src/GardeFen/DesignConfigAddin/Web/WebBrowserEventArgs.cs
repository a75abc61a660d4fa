/*
 * Carries the data that the web form proxy passes to its callbacks. Submit args hold the pressed
 * button and the shared field-state dictionary. Change args hold a field name with its old and new
 * values, and button args hold a button or link ID.
 */
using System;
using System.Collections.Generic;

namespace GardeFen.DesignConfigAddin.Web
{
  public class WebBrowserSubmitEventArgs : EventArgs {
    public string ButtonPressed { get; }
    public Dictionary<string, WebFormFieldState> FormState { get; }

    public WebBrowserSubmitEventArgs(string buttonPressed, Dictionary<string, WebFormFieldState> formState) {
      ButtonPressed = buttonPressed;
      FormState = formState;
    }
  }

  public class WebBrowserChangeEventArgs : EventArgs {
    public string FieldName { get; }
    public string OldValue { get; }
    public string NewValue { get; }

    public WebBrowserChangeEventArgs(string name, string oldvalue, string newvalue) {
      FieldName = name;
      OldValue = oldvalue;
      NewValue = newvalue;
    }
  }

  public class WebBrowserButtonEventArgs : EventArgs {
    public string Button { get; }

    public WebBrowserButtonEventArgs(string button) {
      Button = button;
    }
  }

  public class WebBrowserResourceEventArgs : EventArgs {
    public string Resource { get; }
    /// <summary>
    /// This starts null and is the only settable property here, so a handler can fill it in.
    /// </summary>
    public string OutputData { get; set; } = null;

    public WebBrowserResourceEventArgs(string resource) {
      Resource = resource;
    }
  }
}
