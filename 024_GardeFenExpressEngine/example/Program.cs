/*
 * Fills an FMSemanticEnv with six typed variables, hands it with the optional first argument to a
 * modal frmEditExpression, and turns the dialog result into the exit code: 0 after printing the
 * edited text on OK, 1 after printing Cancelled. The using block disposes the form on either path.
 */
using System;
using System.Windows.Forms;
using GardeFen.Configurator.RDAppContext.GlobalsRD.Enumerate;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.ExpressEngine.Forms;

namespace ExprEditorExample
{
    /// <summary>
    /// Opens the expression editor dialog on a semantic environment with a few variables of
    /// different types and prints the edited expression after OK ("Cancelled" otherwise).
    ///   ExprEditorExample ["EXPRESSION"]
    /// </summary>
    internal static class Program
    {
        /// <summary>The function tier this example's host grants.</summary>
        private const int TierLevel = 1;

        /// <summary>
        /// Windows Forms dialogs need the main thread in a single-threaded apartment.
        /// </summary>
        [STAThread]
        private static int Main(string[] args)
        {
            Application.EnableVisualStyles();

            // Type names are passed as strings (double, integer, string, boolean, date); three
            // variables carry Part as their fourth argument, the rest an empty one.
            var semEnv = new FMSemanticEnv();
            semEnv.AddVar(new FMVar("Length", "double", FMVar.E_VAR_ROLE.ExpressionVariable, "Part", "Length of the part in mm"));
            semEnv.AddVar(new FMVar("Width", "double", FMVar.E_VAR_ROLE.ExpressionVariable, "Part", "Width of the part in mm"));
            semEnv.AddVar(new FMVar("Count", "integer", FMVar.E_VAR_ROLE.ExpressionVariable, "Part", "Number of holes"));
            semEnv.AddVar(new FMVar("Material", "string", FMVar.E_VAR_ROLE.ExpressionVariable, "", "Material name"));
            semEnv.AddVar(new FMVar("Painted", "boolean", FMVar.E_VAR_ROLE.ExpressionVariable, "", "Surface is painted"));
            semEnv.AddVar(new FMVar("Delivery", "date", FMVar.E_VAR_ROLE.ExpressionVariable, "", "Delivery date"));

            string inExp = args.Length > 0 ? args[0] : "";
            using (var form = new frmEditExpression())
            {
                // outExp is read only when the result is OK.
                DialogResult res = form.EditExpression(null, semEnv, E_EXP_TYPE.EXP_EXPRESSION, TierLevel, inExp, out string outExp);
                if (res == DialogResult.OK)
                {
                    Console.WriteLine(outExp);
                    return 0;
                }
                Console.WriteLine("Cancelled");
                return 1;
            }
        }
    }
}
