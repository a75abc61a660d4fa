/*
 * Checks two scopes that change settings of the host application when they are made and restore
 * them on Dispose.
 */
using System.Linq;
using PartCompare.Application;
using SolidEdge.Framework.Interop;
using Xunit;

// Both scopes count their instances in statics: the tests of this class run one after the other.
public class HostScopeTests
{
    [Fact]
    public void NestedAlertScopesRestoreTheSettingOnlyWhenTheOutermostEnds()
    {
        // Alerts start off, so the final False shows the setting from before the outer scope was
        // restored.
        var app = new SolidEdgeHost.Application { DisplayAlerts = false };
        try
        {
            // Each scope turns alerts on, but only disposing the outermost one puts the old value
            // back.
            var outer = new CTurnOnDisplayAters(app);
            var inner = new CTurnOnDisplayAters(app);
            Assert.True(app.DisplayAlerts);
            inner.Dispose();
            Assert.True(app.DisplayAlerts);
            outer.Dispose();
            Assert.False(app.DisplayAlerts);
        }
        finally
        {
            // Quit runs in finally, so the application object is ended whether or not the asserts
            // pass.
            app.Quit();
        }
    }

    [Fact]
    public void PdmScopeSuspendsClientEventsAndOfflineModeOnlyWithAPdmClient()
    {
        var app = new SolidEdgeHost.Application();
        try
        {
            // Offline mode is on beforehand so the later asserts can show it being turned off and
            // then restored.
            app.SetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalOfflineMode, true);
            using (new EnableDisablePDMEvent(app))
            {
                // Without SolidEdgeTCE set, the scope disables no add-in events.
                Assert.Empty(app.DisabledEventAddIns);
            }

            // Any non-null object here counts as a PDM client; the scope then disables the
            // "SEECClient" events and turns offline mode off, and undoes both on Dispose.
            app.SolidEdgeTCE = new object();
            object offline = null;
            using (new EnableDisablePDMEvent(app))
            {
                Assert.Equal(new[] { "SEECClient" }, app.DisabledEventAddIns.ToArray());
                app.GetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalOfflineMode, ref offline);
                Assert.Equal(false, offline);
            }
            Assert.Empty(app.DisabledEventAddIns);
            app.GetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalOfflineMode, ref offline);
            Assert.Equal(true, offline);
        }
        finally
        {
            app.Quit();
        }
    }
}
