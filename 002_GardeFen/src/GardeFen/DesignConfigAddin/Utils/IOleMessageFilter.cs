/*
 * Declares the standard COM message-filter interface by its fixed interface ID, with the
 * SERVERCALL and PENDINGMSG codes its methods return, so managed code can implement it.
 */
namespace GardeFen.DesignConfigAddin.Utils
{
   using System;
   using System.Runtime.InteropServices;

   [ComImport, Guid("00000016-0000-0000-C000-000000000046"),
   InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIUnknown)]
   internal interface IOleMessageFilter
   {
      /// <summary>
      /// PreserveSig makes each method return its int code directly instead of turning it into an
      /// exception.
      /// </summary>
      [PreserveSig]
      int HandleInComingCall(int dwCallType, IntPtr hTaskCaller, int dwTickCount, IntPtr lpInterfaceInfo);

      [PreserveSig]
      int RetryRejectedCall(IntPtr hTaskCallee, int dwTickCount, int dwRejectType);

      [PreserveSig]
      int MessagePending(IntPtr hTaskCallee, int dwTickCount, int dwPendingType);
   }

   enum SERVERCALL
   {
      SERVERCALL_ISHANDLED = 0,
      SERVERCALL_REJECTED = 1,
      SERVERCALL_RETRYLATER = 2
   }

   enum PENDINGMSG
   {
      PENDINGMSG_CANCELCALL = 0,
      PENDINGMSG_WAITNOPROCESS = 1,
      PENDINGMSG_WAITDEFPROCESS = 2
   }
}
