/*
 * Runs a set of user-control pages inside one container, showing only one at a time and sharing a
 * single state object among them. Pages are registered with a key and addressed by a 1-based
 * index, where 0 means no page is shown. The first time a page is entered, SwitchToPage
 * initializes it with the state; it then has the old page leave, makes only the target visible,
 * calls the target's OnEnterPage and raises EnterPage for the host. Save, translate and theme
 * broadcasts reach only pages that have been initialized, and Dispose disposes every page control.
 */
using GardeFen.DesignConfigAddin;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace GardeFen.Managers
{
    internal class WizardManager<T> : IDisposable
        where T : class
    {
        public event EventHandler<WizardManagerEventArgs<T>> EnterPage;
        protected virtual void OnEnterPage(WizardManagerEventArgs<T> e)
        {
            EventHandler<WizardManagerEventArgs<T>> handler = EnterPage;
            if (handler != null)
            {
                handler(this, e);
            }
        }
        
        /// <summary>
        /// Removes any controls already in the container, so it holds only the wizard pages added
        /// later.
        /// </summary>
        public WizardManager(Control container, T state)
        {
            _CurrPageIdx = 0;

            _Container = container;

            _State = state;
            _UCPages = new List<IWizardPage<T>>();
            _UCPagesInitialized = new HashSet<IWizardPage<T>>();
            
            _UCKeys = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);

            _Container.Controls.Clear();
        }
        /// <summary>
        /// The key maps case-insensitively to the page's 1-based index, which is the list count
        /// after adding. Each page must be a Control; it starts hidden and fills the container. A
        /// duplicate key makes the dictionary throw after the page is already in the list, so the
        /// page stays there without a key and is not added to the container; the exception is shown
        /// in a dialog.
        /// </summary>
        public void AddPage(IWizardPage<T> pageUserControl, string key)
        {
            try
            {
                _UCPages.Add(pageUserControl);
                _UCKeys.Add(key, _UCPages.Count);

                Control c = AsControl(pageUserControl);
                c.Dock = DockStyle.Fill;
                c.Visible = false;
                c.Enabled = true;
                c.Margin = new Padding(0, 0, 0, 0);
                c.Padding = new Padding(0, 0, 0, 0);
                c.Update();

                _Container.Controls.Add(c);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(null, ex);
            }
        }
        public int Count => _UCPages != null ? _UCPages.Count : 0;
        public int Current => _CurrPageIdx;
        public string CurrentKey => _CurrPageKey;

        public void EnableAll(bool enabled)
        {
            _UCPages.ForEach((uc) => { AsControl(uc).Enabled = enabled; });
        }

        public Control AsControl(IWizardPage<T> page)
        {
            return (Control)page;
        }

        /// <summary>
        /// An index of 0 or below yields null, and CurrentControl then casts that null to a null
        /// Control.
        /// </summary>
        public IWizardPage<T> CurrentPage => _CurrPageIdx > 0 ? _UCPages[_CurrPageIdx - 1] : null;
        public Control CurrentControl => AsControl(CurrentPage);

        /// <summary>
        /// An unknown key or an out-of-range index returns null, whereas GetPageIndex throws for an
        /// unknown key.
        /// </summary>
        public IWizardPage<T> GetPage(string key)
        {
            if (_UCKeys.ContainsKey(key))
            {
                return GetPage(_UCKeys[key]);
            }

            return null;
        }
        public IWizardPage<T> GetPage(int idx)
        {
            if ((idx > 0) && (idx <= Count))
            {
                return _UCPages[idx - 1];
            }

            return null;
        }
        public int GetPageIndex(string key)
        {
            if (!_UCKeys.ContainsKey(key))
                throw new ArgumentException("Page Key not found: " + key);

            return _UCKeys[key];
        }
        /// <summary>
        /// A missing page gives a null control, so the call does nothing.
        /// </summary>
        public void EnablePage(string key, bool enabled)
        {
            Control c = AsControl(GetPage(key));
            if (c != null)
                c.Enabled = enabled;
        }
        public void EnablePage(int idx, bool enabled)
        {
            Control c = AsControl(GetPage(idx));
            if (c != null)
                c.Enabled = enabled;
        }
        /// <summary>
        /// Each query hands the page a fresh PageInfo by reference and reads back the flag the page
        /// sets; a missing page counts as false.
        /// </summary>
        public bool PageCanSearch(int idx)
        {
            IWizardPage<T> pg = GetPage(idx);
            if (pg != null)
            {
                PageInfo pgInfo = new PageInfo();

                pg.OnPageInfo(ref pgInfo);

                return pgInfo.CanSearch;
            }
            return false;
        }
        public bool PageCanActivate(int idx)
        {
            IWizardPage<T> pg = GetPage(idx);
            if (pg != null)
            {
                PageInfo pgInfo = new PageInfo();

                pg.OnPageInfo(ref pgInfo);

                return pgInfo.CanActivate;
            }
            return false;
        }
        public bool PageCanNotify(IWizardPage<T> page)
        {
            if (page!=null)
            {
                PageInfo pgInfo = new PageInfo();

                page.OnPageInfo(ref pgInfo);

                return pgInfo.CanNotify;
            }
            return false;
        }
        public void SwitchToPage(string key)
        {
            SwitchToPage(key,"");
        }
        public void SwitchToPage(string key, string options)
        {
            if (!_UCKeys.ContainsKey(key))
                throw new ArgumentException("WizardPage: Key not found: " + key);

            SwitchToPage(_UCKeys[key],options);
        }
        public void SwitchToPage(int index)
        {
            SwitchToPage(index,"");
        }
        /// <summary>
        /// Switching to the page already shown skips initialization, leaving, visibility and
        /// OnEnterPage. It still resumes layout and raises EnterPage with the same page as source
        /// and target.
        /// </summary>
        public void SwitchToPage(int index, string options)
        {
            IWizardPage<T> pageFrom = null;
            IWizardPage<T> pageTo = null;
            bool exLayoutSuspended = false;
            try
            {
                try
                {
                    if (_Container.IsDisposed)
                        return;
                    _Container.SuspendLayout();

                    pageFrom = CurrentPage;
                    pageTo = GetPage(index);
                    if (pageFrom == pageTo)
                    {
                    }
                    else
                    {
                        // OnInit runs once per page, before the old page leaves. The page is
                        // marked as initialized first, so an exception inside OnInit does not make
                        // it run again on the next switch.
                        if (pageTo != null && !_UCPagesInitialized.Contains(pageTo))
                        {
                            _UCPagesInitialized.Add(pageTo);
                            pageTo.OnInit(_State);
                        }

                        if (pageFrom != null)
                        {
                            pageFrom.OnLeavePage();
                        }

                        if (_Container.IsDisposed)
                            return;
                        if ((index > 0) && (pageTo != null))
                        {
                            try
                            {
                                AsControl(pageTo).Enabled = true;
                            }
                            catch
                            {
                            }
                        }

                        // Every page is hidden except the target, so an index of 0 or past Count
                        // hides them all.
                        for (int i = 1; i <= Count; i++)
                        {
                            try
                            {
                                Control c = AsControl(_UCPages[i - 1]);
                                c.Visible = (i == index);
                            }
                            catch
                            {
                            }
                        }

                        if (_Container.IsDisposed)
                            return;
                        // Layout is resumed before OnEnterPage, so the page's entry code runs with
                        // layout active; the flag then tells the finally block not to resume
                        // again.
                        if ((index > 0) && (pageTo != null))
                        {
                            _Container.ResumeLayout();
                            exLayoutSuspended = true;
                            pageTo.OnEnterPage(options);
                        }

                        // An index past Count is stored as 0. The current key is found by a
                        // reverse search of the key map and is empty when no page is current.
                        _CurrPageIdx = index > Count ? 0 : index;
                        if (_CurrPageIdx <= 0)
                        {
                            _CurrPageKey = "";
                        }
                        else
                        {
                            _CurrPageKey = _UCKeys.FirstOrDefault((item) => item.Value == index).Key;
                        }
                    }

                    // The description comes from the target's PageInfo and travels with the event;
                    // it stays empty when there is no target page.
                    string decr = "";
                    if (pageTo != null)
                    {
                        PageInfo pgInfo = new PageInfo();
                        pageTo.OnPageInfo(ref pgInfo);
                        decr = pgInfo.PageDesc;
                    }

                    _Container.ResumeLayout();
                    exLayoutSuspended = true;
                    OnEnterPage(new WizardManagerEventArgs<T>()
                    {
                        PageFrom = pageFrom,
                        PageTo = pageTo,
                        TargetPageDescription = decr,
                    });
                }
                catch (Exception ex)
                {
                    // Exceptions from page callbacks are shown in a dialog instead of being passed
                    // to the caller.
                    UIUtil.ShowExceptionDialog(null, ex);
                }
            }
            finally
            {
                // Resumes layout when an early return or an exception came before any resume.
                if (!exLayoutSuspended)
                    _Container.ResumeLayout();
            }
        }

        /// <summary>
        /// From no page it moves to page 1, and at the last page it returns false and stays. With
        /// no pages, the switch to 1 finds nothing, hides all pages and leaves the index at 0,
        /// while still returning true.
        /// </summary>
        public bool SwitchNextPage()
        {
            if (_CurrPageIdx == 0)
            {
                SwitchToPage(1,"");
                return true;
            }
            else if (_CurrPageIdx >= Count)
                return false;

            SwitchToPage(_CurrPageIdx + 1,"");
            return true;
        }

        /// <summary>
        /// From no page it also moves to page 1; on page 1 it returns false.
        /// </summary>
        public bool SwitchPrevPage()
        {
            if (_CurrPageIdx <= 0)
            {
                SwitchToPage(1,"");
                return true;
            }
            else if (_CurrPageIdx == 1)
                return false;

            SwitchToPage(_CurrPageIdx - 1,"");
            return true;
        }

        /// <summary>
        /// Pages never entered are skipped; they have had no OnInit and receive the state when
        /// first shown.
        /// </summary>
        public void BeforeSave()
        {
            _UCPages.ForEach((uc) => {
                if (_UCPagesInitialized.Contains(uc))
                    uc.OnBeforeSave();
            });
        }
        public void TranslatePages()
        {
            _UCPages.ForEach((uc) => { 
                if (_UCPagesInitialized.Contains(uc))
                    uc.OnTranslatePage();
            });
        }
        public void ThemeChange()
        {
            _UCPages.ForEach((uc) => {
                if (_UCPagesInitialized.Contains(uc)) 
                    uc.OnThemeChange();
            });
        }

        /// <summary>
        /// The notification is delivered only when the page's PageInfo reports CanNotify; a null
        /// page is ignored.
        /// </summary>
        public void NotifyPage(IWizardPage<T> page, string eventName, object eventObj)
        {
            if (page == null)
                return;
            if (!PageCanNotify(page))
                return;
            
            page.OnNotifyPage(eventName, eventObj);
        }

        #region IDisposable Support
        private bool disposedValue = false; // To detect redundant calls

        /// <summary>
        /// The flag makes repeat calls do nothing.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    DisposeWizardManager();
                }

                disposedValue = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        /// <summary>
        /// Each control's Dispose is tried separately, so one failure does not stop the rest;
        /// afterwards the manager holds no pages, keys or state.
        /// </summary>
        private void DisposeWizardManager()
        {
            _UCPages.ForEach((uc) => { try { AsControl(uc).Dispose(); } catch { } });
            _CurrPageIdx = 0;

            _State = null;

            _UCPages.Clear();
            _UCPagesInitialized.Clear();

            _UCKeys.Clear();
        }

        private int _CurrPageIdx;
        private string _CurrPageKey;
        private Control _Container;
        private T _State;
        private List<IWizardPage<T>> _UCPages;
        /// <summary>
        /// Values are 1-based page indexes, each one more than the page's position in _UCPages.
        /// </summary>
        private Dictionary<string, int> _UCKeys;
        /// <summary>
        /// Pages that have already received OnInit.
        /// </summary>
        private HashSet<IWizardPage<T>> _UCPagesInitialized;

    }

    public class WizardManagerEventArgs<T> : EventArgs
    {
        public IWizardPage<T> PageFrom { get; set; }
        public IWizardPage<T> PageTo { get; set; }
        public String TargetPageDescription;
    }
}
