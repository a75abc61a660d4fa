/*
 * Exposes the add-in's API to a .NET caller by finding a running host application, locating the
 * add-in in its AddIns collection and forwarding each interface call by name through
 * LateBindingUtil. One of the two Init methods must run first to set the host object. Each
 * forwarding method then calls GetDesignConfigAddinObject, which revalidates the active document
 * and refreshes the cached add-in object in _DesignConfigApi. The status and message methods read
 * only that cache, so they return defaults until GetDesignConfigAddinObject has run. The install
 * folder, read from the current user's registry, drives assembly resolution and the version and
 * installed checks.
 */
using System;
using System.Collections;
using System.Linq;
using GardeFen.DesignConfigAddin.Interfaces;
using System.Reflection;
using Microsoft.Win32;
using System.Runtime.InteropServices;
using System.IO;
using System.Diagnostics;

namespace GardeFen
{
    /// <summary>
    /// This Api dll is meant to be used as external library within a .net program as class instance. 
    /// This object implements IDesignConfigApi and expose all API functionality of it
    /// </summary>
    public class DesignConfigApi : IDesignConfigApi
    {
        /// <summary>
        /// Host application object, set by either Init method. While it is null,
        /// GetDesignConfigAddinObject throws.
        /// </summary>
        object _SEApp;
        /// <summary>
        /// Cache of the add-in's API object. It is written only by GetDesignConfigAddinObject and
        /// cleared by both Init methods. The status methods read it without revalidating.
        /// </summary>
        object _DesignConfigApi;

        /// <summary>
        /// Install folder from the registry. Once a non-null value is read, it is kept for the life
        /// of the instance.
        /// </summary>
        string _DesignConfigPath = null;

        public DesignConfigApi()
        {
            // Lets the runtime find the add-in's assemblies in the install folder when normal
            // probing fails. The handler is attached to the whole AppDomain, not just to this
            // instance.
            AppDomain.CurrentDomain.AssemblyResolve += CurrentDomain_AssemblyResolve; ;
        }

        #region Initialize Solid Edge Instance for Use
        //This call be called programmically
        //Or from Solid Edge instances generic method that receives SE Application instance as argument, implementing Api addin
        public void InitBySolidEdgeInstance(object SEApp)
        {
            _SEApp = SEApp;
            // Cleared so the status methods cannot reach an add-in object from a previous host
            // before a forwarding call fetches a new one.
            _DesignConfigApi = null;
        }

        //Some clients may not support the calls above and this can be helpful
        public void InitByActiveSolidEdge()
        {
            // Reset first, so a failed lookup leaves no earlier host in place.
            _SEApp = null;
            try
            {
                // Any failure to find a running instance is swallowed here and reported by the
                // single exception below.
                _SEApp = SolidEdgeHost.Activation.GetActiveObject("SolidEdge.Application");
            }
            catch (Exception)
            {
            }

            if (_SEApp == null) throw new ApplicationException("Cannot locate existing solidedge instance");
            _DesignConfigApi = null;
        }
        #endregion
        private Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            // Only these two case-sensitive name prefixes are handled. Returning null for any
            // other request leaves it to other handlers or to a normal load failure.
            if (args.Name.StartsWith("GardeFen") || args.Name.StartsWith("DesignConfig"))
            {
                string path = DesignConfigInstallPath;
                if (path == null) return null;
                // Strips version, culture and key from the display name: 'DesignConfigAddin,
                // Culture=neutral, PublicKeyToken=null' becomes 'DesignConfigAddin', giving
                // <install>\DesignConfigAddin.dll.
                string assemName = new AssemblyName(args.Name).Name;
                string assemPath = Path.Combine(path, assemName + ".dll");

                if (File.Exists(assemPath))
                {
                    return Assembly.LoadFrom(assemPath);
                }
            }
            return null;
        }

        public string DesignConfigInstallPath
        {
            get
            {
                // A null result from a missing key or value is not cached, so later reads query
                // the registry again.
                if (_DesignConfigPath != null) return _DesignConfigPath;
                else
                {
                    RegistryKey key = null;
                    try
                    {
                        string SubKeyPath = @"SOFTWARE\GardeFen\Products\DesignConfig";
                        // Opened read-only, and only under the current user's hive. A missing key
                        // leaves the path null rather than throwing.
                        key = Registry.CurrentUser.OpenSubKey(SubKeyPath, false);
                        if (key != null)
                        {
                            // A value that is not a string makes this cast throw, and that
                            // exception reaches the caller through the catch below.
                            _DesignConfigPath = (string)key.GetValue("InstallPath", null);
                        }
                    }
                    catch (Exception ex)
                    {
                        throw ex;
                    }
                    finally
                    {
                        // The key is closed on every path, including when an exception propagates.
                        if (key != null) key.Close();
                    }

                    return _DesignConfigPath;
                }
            }
        }

        #region Private 

        /// <summary>
        /// Revalidates host state on every call. The active document must exist and be an assembly;
        /// then the add-in is looked up by one of two identifiers and its API object is cached.
        /// Because GetProperty returns defaults instead of throwing, failed reads surface as nulls
        /// or zeros, which the checks below reject.
        /// </summary>
        public object GetDesignConfigAddinObject()
        {
            if (_SEApp == null) throw new ArgumentException("InitBySolidEdgeInstance not called");

            //Get the Active Document from SolidEdge to make sure we are in Assy document
            object activeDocument = LateBindingUtil.GetProperty<object>(_SEApp, "ActiveDocument");
            if (activeDocument == null) throw new ArgumentException("SolidEdge must contain an assembly model");

            //SEDocumentType.igAssemblyDocument
            int docType = LateBindingUtil.GetProperty<int>(activeDocument, "Type");
            // A document whose Type cannot be read yields 0 from GetProperty and is rejected here
            // like any non-assembly.
            if (docType != 3) throw new ArgumentException("SolidEdge document must be of Assembly type");

            //Get the AddIns collection
            object addIns = LateBindingUtil.GetProperty<object>(_SEApp, "AddIns");
            if (addIns == null) throw new InvalidCastException("Cannot retrieve AddIns collection from SolidEdge");

            object addInControl = null;
            // A missing item yields an exception, not null, because Invoke does not swallow
            // errors; the second identifier is tried when the first lookup fails or returns null.
            try
            {
                addInControl = LateBindingUtil.Invoke<object>(addIns, "Item", "{86406E62-96AA-4C8C-8AA7-22D75AF1246D}");
            }
            catch (Exception)
            {
                addInControl = null;
            }
            if (addInControl == null)
            {
                // Unlike the first lookup, a failure here is not caught and reaches the caller.
                addInControl = LateBindingUtil.Invoke<object>(addIns, "Item", "{BF1C1BB8-75EE-444A-8DCE-0F1521D07640}");
            }


            if (addInControl == null) throw new InvalidCastException("Cannot retrieve Design Configurator Addin from SolidEdge");

            // A failed read of Object yields null, which is still cached. Each forwarding method
            // then throws at its own null check.
            object configApi = LateBindingUtil.GetProperty<object>(addInControl, "Object");
            _DesignConfigApi = configApi;
            return configApi;
        }

        #endregion

        #region IDesignConfigApi Members

        public int GetActiveLicense()
        {
            return GetActiveLicense(true);
        }

        public int GetActiveLicense(bool Escalate)
        {
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            // Arguments are packed in the order the add-in method takes them. InvokeMember selects
            // the member by name and by argument count and types.
            object[] args = new object[] { Escalate };
            return LateBindingUtil.Invoke<int>(configApi, "GetActiveLicense", ref args);
        }

        public string GetActiveDataModelJson()
        {
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            return LateBindingUtil.Invoke<string>(configApi, "GetActiveDataModelJson");
        }

        public string GetActiveInputsJson()
        {
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            return LateBindingUtil.Invoke<string>(configApi, "GetActiveInputsJson");
        }

        public string[] GetInputFields(bool RequiredOnly)
        {
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            object[] args = new object[] { RequiredOnly };
            return LateBindingUtil.Invoke<string[]>(configApi, "GetInputFields", ref args);
        }

        public string GetActiveBomJson(string Options)
        {
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            object[] args = new object[] { Options };
            return LateBindingUtil.Invoke<string>(configApi, "GetActiveBomJson", ref args);
        }

        public string GetActiveFile()
        {
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            return LateBindingUtil.Invoke<string>(configApi, "GetActiveFile");
        }

        public bool StartExecuteRules(Hashtable Inputs, string Options)
        {
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            // The Hashtable is handed over as is. StartExecuteRulesJson below makes the same kind
            // of call with the inputs already serialized as a JSON string.
            object[] args = new object[] { Inputs, Options };
            return LateBindingUtil.Invoke<bool>(configApi, "StartExecuteRules", ref args);
        }

        public bool StartExecuteRulesJson(string InputsAsJson, string Options)
        {
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            object[] args = new object[] { InputsAsJson, Options };
            return LateBindingUtil.Invoke<bool>(configApi, "StartExecuteRulesJson", ref args);
        }

        /// <summary>
        /// From here down to IsLastExecutionFailed, the methods skip GetDesignConfigAddinObject and
        /// use the cache. They need no active assembly and do not throw when nothing was fetched:
        /// with an empty cache they return null, false or an empty string.
        /// </summary>
        public string GetExecuteRulesStateJson()
        {
            object configApi = _DesignConfigApi;
            if (_DesignConfigApi == null) return null;
            return LateBindingUtil.Invoke<string>(configApi, "GetExecuteRulesStateJson");
        }

        public string GetProgressInfo()
        {
            object configApi = _DesignConfigApi;
            if (_DesignConfigApi == null) return null;
            return LateBindingUtil.Invoke<string>(configApi, "GetProgressInfo");
        }

        public bool StopExecuteRules()
        {
            object configApi = _DesignConfigApi;
            if (_DesignConfigApi == null) return false;
            return LateBindingUtil.Invoke<bool>(configApi, "StopExecuteRules");
        }

        public string GetLastLogResult()
        {
            object configApi = _DesignConfigApi;
            // Unlike the state and progress methods, which return null, the two message methods
            // return an empty string when no add-in object is cached.
            if (_DesignConfigApi == null) return String.Empty;
            return LateBindingUtil.Invoke<string>(configApi, "GetLastLogResult");
        }
        
        public bool IsExecuteRulesRunning()
        {
            object configApi = _DesignConfigApi;
            if (_DesignConfigApi == null) return false;
            return LateBindingUtil.Invoke<bool>(configApi, "IsExecuteRulesRunning");
        }

        public bool IsDesignConfigBusy()
        {
            object configApi = _DesignConfigApi;
            if (_DesignConfigApi == null) return false;
            return LateBindingUtil.Invoke<bool>(configApi, "IsDesignConfigBusy");
        }

        /// <summary>
        /// Cache-only as well, so it reports false rather than an error before any forwarding call
        /// has fetched the add-in.
        /// </summary>
        public bool DesignConfigDataExists()
        {
            object configApi = _DesignConfigApi;
            if (_DesignConfigApi == null) return false;
            return LateBindingUtil.Invoke<bool>(configApi, "DesignConfigDataExists");
        }

        public string GetLastErrorMessage()
        {
            object configApi = _DesignConfigApi;
            if (_DesignConfigApi == null) return String.Empty;
            return LateBindingUtil.Invoke<string>(configApi, "GetLastErrorMessage");
        }

        public bool IsLastExecutionFailed()
        {
            object configApi = _DesignConfigApi;
            if (_DesignConfigApi == null) return false;
            return LateBindingUtil.Invoke<bool>(configApi, "IsLastExecutionFailed");
        }

   

        public string GetDesignConfigVersion()
        {
            // Reads the version from the add-in dll's file metadata and needs no host application.
            // A missing registry path and a missing dll give the same text.
            string installPath = DesignConfigInstallPath;
            if (installPath == null) return "Unknown (DesignConfigAddin.dll missing)";
            string dllPath = Path.Combine(installPath, "DesignConfigAddin.dll");
            if (!File.Exists(dllPath)) return "Unknown (DesignConfigAddin.dll missing)";

            FileVersionInfo fvi = FileVersionInfo.GetVersionInfo(dllPath);
            return fvi.FileVersion;
        }

        /// <summary>
        /// Checks if the DesignConfig Addin is present in the registry and installed on the machine.
        /// </summary>
        /// <returns>True if installed and dll exists.</returns>
        public bool IsDesignConfigInstalled()
        {
            // Checks only the registry path and the dll on disk; it does not consult the host
            // application or its AddIns collection.
            string installPath = DesignConfigInstallPath;
            if (installPath == null) return false;
            string dllPath = Path.Combine(installPath, "DesignConfigAddin.dll");
            return File.Exists(dllPath);
        }

        public bool PackAndGo(string Target, string Options)
        {
            // Forwards the target and options unchanged, after the same revalidation as the other
            // forwarding calls.
            object configApi = GetDesignConfigAddinObject();
            if (configApi == null) throw new InvalidCastException("Design Configurator Addin expose a null Api object");
            object[] args = new object[] { Target, Options };
            return LateBindingUtil.Invoke<bool>(configApi, "PackAndGo", ref args);
        }
        #endregion
    }
}
