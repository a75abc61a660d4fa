/*
 * Defines the contract a wizard page implements, generic over a shared state type handed over once
 * through OnInit. It also defines a PageInfo struct in which a page reports what it supports and a
 * description.
 */
using System;

namespace GardeFen.Managers
{
    public interface IWizardPage<T>
    {
        void OnInit(T state);

        void OnEnterPage(String options);
        void OnLeavePage();
        void OnReloadPage();
        void OnClearPage();
        void OnLockPage(bool value);
        void OnTranslatePage();
        void OnThemeChange();
        void OnBeforeSave();
        /// <summary>
        /// Passed by ref so the page writes its flags and description straight into the caller's
        /// struct.
        /// </summary>
        void OnPageInfo(ref PageInfo info);
        void OnSearchNext(String text);
        void OnHelp();
        void OnLicenseChange();
        void OnNotifyPage(String eventName, Object eventArg);
    }

    public struct PageInfo
    {
        public bool CanActivate;
        public bool CanSearch;
        public bool CanTranslate;
        public bool CanReload;
        public bool CanSave;
        public bool CanHelp;
        public bool CanNotify;
        public String PageDesc;
    }
}
