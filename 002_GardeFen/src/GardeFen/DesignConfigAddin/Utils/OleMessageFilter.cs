namespace GardeFen.DesignConfigAddin.Utils
{
   using System;
   using System.Runtime.InteropServices;

   /// <summary>
   /// The message filter the runner registers on its thread while it drives the host, so that calls
   /// the busy host rejects are retried instead of failing. Where ole32 is not to be had (Mono on
   /// Linux), registering does nothing.
   /// </summary>
   internal class OleMessageFilter : IOleMessageFilter
   {
      [DllImport("ole32.dll")]
      private static extern int CoRegisterMessageFilter(IOleMessageFilter newFilter, out IOleMessageFilter oldFilter);

      public static void Register()
      {
         Set(new OleMessageFilter());
      }

      public static void Revoke()
      {
         Set(null);
      }

      private static void Set(IOleMessageFilter filter)
      {
         try
         {
            CoRegisterMessageFilter(filter, out _);
         }
         catch (DllNotFoundException) { }
         catch (EntryPointNotFoundException) { }
      }

      int IOleMessageFilter.HandleInComingCall(int dwCallType, IntPtr hTaskCaller, int dwTickCount, IntPtr lpInterfaceInfo)
      {
         return (int)SERVERCALL.SERVERCALL_ISHANDLED;
      }

      /// <summary>A call the server asks to retry later is retried after 99 ms; any other rejection is given up.</summary>
      int IOleMessageFilter.RetryRejectedCall(IntPtr hTaskCallee, int dwTickCount, int dwRejectType)
      {
         return dwRejectType == (int)SERVERCALL.SERVERCALL_RETRYLATER ? 99 : -1;
      }

      int IOleMessageFilter.MessagePending(IntPtr hTaskCallee, int dwTickCount, int dwPendingType)
      {
         return (int)PENDINGMSG.PENDINGMSG_WAITDEFPROCESS;
      }
   }
}
