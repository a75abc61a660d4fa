namespace AddInStorage
{
   using System;
   using System.Runtime.InteropServices;
   using System.Runtime.InteropServices.ComTypes;

   /// <summary>
   /// Offers static methoc for manipulate ole structured storage files.
   /// Wraps native methods exported by OLE32.Dll.
   /// </summary>
   public static class OLEUtil
   {
      /// <summary>
      /// This function verifies if a specified file is a compound file object (also 
      /// known as a storage object).
      /// </summary>
      /// <param name="pwcsName">
      /// Pointer to the unicode string containing the name of the file for
      /// StgIsStorageFile to check
      /// </param>
      /// <returns>
      /// This function returns S_OK if the specified file is a compound file, or
      /// S_FALSE if the file is not a compound file. Otherwise, the value is an
      /// error returned by the platform.
      /// </returns>
      [DllImport("ole32.dll", EntryPoint="StgIsStorageFile")]
      public static extern int StgIsStorageFile([
         MarshalAs(UnmanagedType.LPWStr)]
         string pwcsName);

      /// <summary>
      /// This API opens an existing root storage object in the file system.
      /// </summary>
      /// <param name="pwcsName">The fully-qualified path of the file containing
      /// the storage. This must be a path on the local machine; it cannot be a UNC
      /// (network) path.</param>
      /// <param name="pstgPriority">If not NULL, the storage is a reopen of the
      /// passed-in storage, but with support for an additional open mode (typically
      /// promote to STGM.TRANSACTED.</param>
      /// <param name="grfMode">Must be a valid combination of the access and
      /// sharing flags, subject to the constraints described for the individual
      /// flags.</param>
      /// <param name="snbExclude">Must be NULL.</param>
      /// <param name="reserved">Reserved; must be 0.</param>
      /// <param name="ppstgOpen">Address of the IStorage interface pointer
      /// variable to receive the interface pointer to the new storage object. If 
      /// an error occurs, *ppstgOpen is set to NULL.</param>
      /// <returns>
      /// This function can return the standard return values E_FAIL,
      /// E_INVALIDARG, E_OUTOFMEMORY, and E_UNEPECTED, as well as
      /// STG_E_ACCESSDENIED, STG_E_FILENOTFOUND, STG_E_INSUFFICIENTMEMORY,
      /// STG_E_INVALIDFLAG, STG_E_INVALIDNAME, STG_E_INVALIDPARAMETER,
      /// STG_E_INVALIDPOINTER, STG_E_OLDFORMAT, STG_E_OLDDLL, STG_E_SHAREVIOLATION.
      /// Methods in derived classes of IStorage may return more error codes.
      /// </returns>
      [DllImport("ole32.dll", EntryPoint="StgOpenStorage")]
      public static extern int StgOpenStorage(
         [MarshalAs(UnmanagedType.LPWStr)]
         string pwcsName, IStorage pstgPriority, STGM grfMode, IntPtr snbExclude,
         uint reserved, out IStorage ppstgOpen);
   }
}
