/*
 * Contract for the embedded web page through which the add-in shows its input form, its runner and
 * its completion screen. Page interactions reach the host through the Submit, Change, Button and
 * Resource events. The setup methods fill the page for each screen, and field and progress methods
 * update it. Page state moves between the E_PAGESTATE values through SetPageState, and the
 * readiness checks let a caller test whether the browser is initialized and navigation has
 * finished.
 */
namespace GardeFen.DesignConfigAddin.Web
{

   using Microsoft.Web.WebView2.Core;

   using Newtonsoft.Json.Linq;

   using GardeFen.DesignConfigAddin.Utils;
   using GardeFen.Managers;

   using System;
   using System.Collections.Generic;


   /// <summary>
   /// Records which screen the page is showing; Unknown is the default value.
   /// </summary>
   public enum E_PAGESTATE
   {
      Unknown,
      Player,
      Report,
      Runner,
      Completed
   }

   /// <summary>
   /// IDisposable lets an owner release the browser resources held by an implementation.
   /// </summary>
   public interface IWebBrowserProxy : IDisposable
   {
      event EventHandler<WebBrowserSubmitEventArgs> Submit;
      event EventHandler<WebBrowserChangeEventArgs> Change;
      event EventHandler<WebBrowserButtonEventArgs> Button;
      event EventHandler<WebBrowserResourceEventArgs> Resource;

      void InitializeWebPage();

      void EmitWebPageHtml(string html, string resourcepath);
      string GetWebPageHtml();

      void SaveHtmlPage(string playerFile, bool openPage);
      void NavigateToFile(string htmlFile);

      void SetupHtmlForm(string htmlControls, Dictionary<String,WebFormFieldState> formState,
         string btn_config, string tip_config);

      void SetupHtmlRunner(string initcaption, string initmessage, string title,
                  string btn_abort, string btn_play, string btn_pause, string btn_step);

      void SetupHtmlCompleted(string header, string message, string imgSource, string btn_restart, string btn_log, string btn_packandgo, bool disable_packandgo);

      void UpdateFieldsValueAndVisibility();
      bool UpdateFieldsValidation();
      void SetFieldValue(string field, string value);
      void SetProgress(string caption, string message, double percent);
      void SetRunner(int mode);
      void SetHourglass(bool value);
      void Focus();
      Dictionary<String,WebFormFieldState> FormState();
     Dictionary<string, string> GetFormValues();

      E_PAGESTATE GetPageState();
      void SetPageState(E_PAGESTATE state);

      void DoIdle();

      bool IsBrowserInitialized();
      bool IsNavigationCompleted();
   }
}
