/*
 * Declares the COM-visible contract, fixed by its GUID, that DesignConfigApi implements by
 * forwarding each member by name to the add-in's own API object.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace GardeFen.DesignConfigAddin.Interfaces
{
    /// <summary>
    /// Api interface of the Design Configurator addin.
    /// </summary>
    [Guid("FD017F20-9A40-48E7-A201-4052533B920A")]
    [ComVisible(true)]
    public interface IDesignConfigApi
    {
        /// <summary>
        /// In DesignConfigApi, GetDesignConfigVersion reads only the dll on disk.
        /// DesignConfigDataExists and the members from GetExecuteRulesStateJson down to
        /// IsLastExecutionFailed read only the cached add-in object. The rest, PackAndGo included,
        /// fetch the add-in object afresh.
        /// </summary>
        int GetActiveLicense();
        int GetActiveLicense(bool Escalate);

        string GetDesignConfigVersion();
        bool DesignConfigDataExists();

        string GetActiveDataModelJson();
        string GetActiveInputsJson();
        string[] GetInputFields(bool RequiredOnly);

        string GetActiveBomJson(string Options);
        string GetActiveFile();
        
        bool StartExecuteRules(Hashtable Inputs, string Options);
        bool StartExecuteRulesJson(string InputsAsJson, string Options);
        string GetExecuteRulesStateJson();

        string GetProgressInfo();
        bool StopExecuteRules();
        string GetLastLogResult();
        string GetLastErrorMessage();
        bool IsExecuteRulesRunning();
        bool IsDesignConfigBusy();
        bool IsLastExecutionFailed();
        bool PackAndGo(string Target, string Options);
    }
}
