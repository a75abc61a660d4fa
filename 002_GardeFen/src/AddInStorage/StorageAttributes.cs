namespace AddInStorage
{
   using System;
   using System.Runtime.InteropServices;

   using static STGM;

   /// <summary>
   /// Values follow the STATFLAG constants of the Windows storage API.
   /// </summary>
   public enum STATFLAG : uint
   {
      DEFAULT = 0,
      NONAME = 1,
      NOOPEN = 2
   }

   /// <summary>
   /// Flags, so modes can be combined; DEFAULT is zero and so adds nothing when OR'ed in.
   /// </summary>
   [Flags]
   public enum STGC
   {
      /// <summary>
      /// Same as Commit(0)
      /// </summary>
      DEFAULT = 0,

      /// <summary>
      /// Overwrite existing changes.
      /// </summary>
      OVERWRITE = 1,

      /// <summary>
      /// Simple mode! commits only if this storage's parent has not been modified
      /// since last commit.
      /// </summary>
      ONLYIFCURRENT = 2,

      /// <summary>
      /// Asks this storage to commit its content to a cache (i.e. presumably a
      /// buffer in memory) but it don't write modifications to the underlying
      /// file device and do no update the file's time stamp.
      /// </summary>
      DANGEROUSLYCOMMITMERELYTODISKCACHE = 4,

      /// <summary>
      /// In transactioned storages, consolidates the file by writing all
      /// the outstanding changes to the parent storage and committing it.
      /// </summary>
      CONSOLIDATE = 8
   }

   /// <summary>
   /// STGTY Enumeration
   /// This enumeration identifies the type of an open storage element.
   /// </summary>
   public enum STGTY
   {
      /// <summary>
      /// This element is an IStorage object.
      /// </summary>
      STORAGE = 0x1,

      /// <summary>
      /// This element is an IStream object.
      /// </summary>
      STREAM = 0x2,

      /// <summary>
      /// This element is an ILockBytes object.
      /// </summary>
      LOCKBYTES = 0x3,

      /// <summary>
      /// This element is an IProperty object.
      /// </summary>
      PROPERTY = 0x4
   }
}
