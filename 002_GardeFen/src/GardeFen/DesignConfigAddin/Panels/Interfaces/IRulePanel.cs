/*
 * Edit cycle for a rule panel: start, end or restore, plus validation messages.
 */
namespace GardeFen.DesignConfigAddin.Panels.Interfaces
{
   using System.Collections.Generic;

   interface IRulePanel
   {
      void OnStartEditRule(RuleItem rule);
      void OnEndEditRule();

      void OnRestoreEditRule();
      List<string> CheckRule();
   }

}
