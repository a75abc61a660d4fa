using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Engine;
using Xunit;

namespace DesignConfigAddinTests
{
    /// <summary>The rules engine's expression runtime: variables, rule variables answered by RuleRequest (cached until cleared), and the check of a faulty expression.</summary>
    public class RuntimeTests
    {
        [Fact]
        public void RuleVariableIsAskedOnceUntilTheCacheIsCleared()
        {
            var xr = new XRuntime();
            int asked = 0;
            xr.RuleRequest += (s, e) => { asked++; e.OutValue = FMValue.NewDouble(e.RuleName == "Area" ? 6.0 : 0.0); };
            xr.AddVar("Width", "double", 2.0, "", "Input");
            xr.AddRuleVar("Area", "double", "", "Rules");

            Assert.Equal(8.0, xr.EvalAsDouble("Area + Width", out string err), 6);
            Assert.Equal("", err);
            Assert.Equal(12.0, xr.EvalAsDouble("Area * Width", out err), 6);
            Assert.Equal(1, asked);
            xr.ClearCachedRules();
            xr.EvalAsDouble("Area", out err);
            Assert.Equal(2, asked);
        }

        [Fact]
        public void FaultyExpressionIsReportedWithItsMessage()
        {
            var xr = new XRuntime();
            xr.AddVar("Width", "double", 2.0, "", "Input");
            Assert.NotNull(xr.CheckExpression("Width * 2", out string err));
            Assert.Null(xr.CheckExpression("Width * Height", out err));
            Assert.Contains("Height", err);
        }
    }
}
