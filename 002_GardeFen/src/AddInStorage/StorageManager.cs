/*
 * Stores a typed data model as indented UTF-8 JSON inside a Solid Edge document's add-in storage,
 * and reads it back either from an open document or straight from a closed .asm compound file. For
 * an open document, the storage comes from the document's indexer under the add-in name, and the
 * stream inside it is named after T's type name. Each call gets the storage and stream, works on
 * them, and releases both COM objects in finally blocks. The file-based methods use OpenMcdf
 * read-only and walk AddInsStorage, then the add-in's storage, then a stream named DataModel.
 */
using System;
using System.Numerics;
using System.IO;
using GardeFen.BaseAddIn;
using GardeFen.VisualBasic.Utility;

using Newtonsoft.Json;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.InteropServices;
using OpenMcdf;
using System.Text;
using SolidEdge.Framework.Interop;

namespace AddInStorage
{
    /// <summary>
    /// T needs a parameterless constructor because GetDataModelFromStorage creates a new T when the
    /// stream is missing and CreateIfMissing is set.
    /// </summary>
    public class StorageManager<T> where T : new()
    {
        #region public static methods

        public static bool HasDataModelFromStorage(string AppName, SolidEdgeDocument doc)
        {
            IStorage storage = null;

            try
            {
                string StreamName = typeof(T).Name;

                try
                {
                    // If the indexer throws, the error is swallowed and storage stays null, so the
                    // method reports false instead of failing.
                    storage = (IStorage)doc[AppName, 0];
                }
                catch { }

                if (storage == null) return false;

                IStream OStream = null;
                try
                {
                    // Sub-elements of a structured storage must be opened with SHARE_EXCLUSIVE. A
                    // missing stream throws, which is swallowed and leaves OStream null.
                    storage.OpenStream(StreamName, IntPtr.Zero, (int)(STGM.READ | STGM.SHARE_EXCLUSIVE), 0, out OStream);
                }
                catch { }

                bool exists = OStream != null;
                // The stream is only probed for existence, so it is released at once. The storage
                // itself is released in the finally block.
                InteropUtility.ReleaseComObject(OStream);
                return exists;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                InteropUtility.ReleaseComObject(storage);
            }
        }

        public static T GetDataModelFromStorage(string AppName, SolidEdgeDocument doc, Boolean CreateIfMissing)
        {

            IStorage storage = null;

            try
            {
                T result = default(T);
                string StreamName = typeof(T).Name;

                // Unlike the Has and Set methods, a failure here is not caught and propagates to
                // the caller.
                storage = (IStorage)doc[AppName, 0];

                IStream OStream = null;
                try
                {
                    storage.OpenStream(StreamName, IntPtr.Zero, (int)(STGM.READ | STGM.SHARE_EXCLUSIVE), 0, out OStream);
                }
                catch { }

                if (OStream == null)
                {
                    // Without CreateIfMissing, a missing stream returns default(T), which is null
                    // for reference types, and nothing is written.
                    if (CreateIfMissing)
                    {
                        // STGM.CREATE replaces any stream of the same name. The new T() written
                        // here is also returned, so the caller and the document start out holding
                        // the same default content.
                        storage.CreateStream(StreamName, (int)(STGM.CREATE | STGM.READWRITE | STGM.SHARE_EXCLUSIVE), 0, 0, out OStream);

                        // OStream is now assigned, just serialize it into the document
                        result = new T();
                        try
                        {
                            _WriteToStream(OStream, result);
                        }
                        finally
                        {
                            InteropUtility.ReleaseComObject(OStream);
                        }

                        // Nulling the reference after release keeps later code from using the
                        // released COM object.
                        OStream = null;
                    }

                    return result;
                }

                try
                {
                    _ReadFromStream(OStream, out result);
                }
                finally
                {
                    InteropUtility.ReleaseComObject(OStream);
                }

                OStream = null;
                return result;

            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                InteropUtility.ReleaseComObject(storage);
            }
        }

        public static void SetDataModelToStorage(string AppName, SolidEdgeDocument doc, T data)
        {
            IStorage storage = null;

            try
            {
                string StreamName = typeof(T).Name;

                try
                {
                    // If the document has no storage for AppName, the method returns without
                    // writing anything.
                    storage = (IStorage)doc[AppName, 0];
                }
                catch
                {
                    return;
                }

                // Passing null data deletes the model's stream. An error such as the stream not
                // existing is ignored.
                if (data == null)
                {
                    try
                    {
                        storage.DestroyElement(StreamName);
                    }
                    catch { }

                    return;
                }

                IStream OStream = null;
                try
                {
                    // Opened write-only, so the data is overwritten in place. If it cannot be
                    // opened, a new stream is created below.
                    storage.OpenStream(StreamName, IntPtr.Zero, (int)(STGM.WRITE | STGM.SHARE_EXCLUSIVE), 0, out OStream);
                }
                catch { }

                if (OStream == null)
                {
                    storage.CreateStream(StreamName, (int)(STGM.CREATE | STGM.READWRITE | STGM.SHARE_EXCLUSIVE), 0, 0, out OStream);
                }

                // OStream is now assigned, just serialize it into the document
                try
                {
                    _WriteToStream(OStream, data);
                }
                finally
                {
                    InteropUtility.ReleaseComObject(OStream);
                }
            }
            catch
            {
                throw;
            }
            finally
            {
                InteropUtility.ReleaseComObject(storage);
            }
        }
        #endregion


        #region private static methods

        /// <summary>
        /// Serializes to indented JSON, encodes it as UTF-8, truncates the stream to exactly that
        /// length, writes from the current position, and commits. For example, a 120-byte JSON
        /// written over a 300-byte old stream leaves 120 bytes, with no leftover tail.
        /// </summary>
        private static void _WriteToStream(IStream stream, T data)
        {
            JsonSerializerSettings SerSet = new JsonSerializerSettings
            {
                Formatting = Formatting.Indented
            };


            String jsonString = JsonConvert.SerializeObject(data, SerSet);

            // convert the string to a byte[] array with UTF8 encoding
            var bytes = Encoding.UTF8.GetBytes(jsonString);

            // set the size of the stream to the number of bytes required
            stream.SetSize(bytes.Length);

            // write the bytes into the comstream
            stream.Write(bytes, bytes.Length, IntPtr.Zero);
            stream.Commit(1);

        }

        /// <summary>
        /// Pairs with _WriteToStream: the whole stream is buffered through ReadToMemoryStream,
        /// decoded as UTF-8, and deserialized as T.
        /// </summary>
        private static void _ReadFromStream(IStream stream, out T data)
        {

            byte[] bytes;
            using (MemoryStream memoryStream = stream.ReadToMemoryStream())
            {
                bytes = memoryStream.ToArray();
            }

            // convert the bytes to unicode string
            var jsonString = Encoding.UTF8.GetString(bytes);

            JsonSerializerSettings SerSet = new JsonSerializerSettings
            {
                Formatting = Formatting.Indented
            };


            data = (T)JsonConvert.DeserializeObject(jsonString, typeof(T), SerSet);

        }
        #endregion

        #region public static methods for SerializerLib

        /// <summary>
        /// Returns true once AddInsStorage and the AppName storage exist in the file. It does not
        /// check for the DataModel stream inside them. Any path that is empty, lacks the .asm
        /// extension (case-insensitive) or does not exist returns false before the file is opened.
        /// </summary>
        public static bool HasDataModelFromStorage(string AppName, string asmfile)
        {
            try
            {
                if (String.IsNullOrEmpty(asmfile)) return false;
                if (Path.GetExtension(asmfile).ToLowerInvariant() != ".asm") return false;
                if (!File.Exists(asmfile)) return false;


                using (RootStorage rootStorage = RootStorage.OpenRead(asmfile, StorageModeFlags.None))
                {
                    Storage storage;
                    if (!rootStorage.TryOpenStorage("AddInsStorage", out storage)) return false;
                    Storage AppStorage;
                    if (!storage.TryOpenStorage(AppName, out AppStorage)) return false;
                    return true;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// The stricter counterpart of the check above: each missing piece raises an exception that
        /// names what is absent. The result is the raw JSON text, not a deserialized object.
        /// </summary>
        public static string GetDataModelJsonFromStorage(string AppName, string asmfile)
        {
            try
            {
                if (String.IsNullOrEmpty(asmfile)) throw new ArgumentNullException("Assembly File");
                if (Path.GetExtension(asmfile).ToLowerInvariant() != ".asm") throw new ArgumentException("File must have .asm SolidEdge Assembly extension");
                if (!File.Exists(asmfile)) throw new FileNotFoundException();

                using (RootStorage rootStorage = RootStorage.OpenRead(asmfile, StorageModeFlags.None))
                {
                    Storage addinsStorage;
                    if (!rootStorage.TryOpenStorage("AddInsStorage", out addinsStorage))
                    {
                        throw new ArgumentException("Assembly file do not contain any AddinsStorage");
                    }
                    Storage AppStorage;
                    if (!addinsStorage.TryOpenStorage(AppName, out AppStorage))
                    {
                        throw new ArgumentException("Assembly file do not contain any DesignConfig informations");
                    }
                    CfbStream stream;
                    if (!AppStorage.TryOpenStream("DataModel", out stream))
                    {
                        throw new ArgumentException("Assembly file do not contain any DesignConfig DataModel");
                    }

                    // Sizes the buffer to the stream length and fills it with a single Read before
                    // decoding it as UTF-8.
                    byte[] bytes = new byte[stream.Length];
                    stream.Read(bytes, 0, bytes.Length);

                    string jsonString = Encoding.UTF8.GetString(bytes);
                    return jsonString;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Any error from reading the file propagates. A JSON null gives a null result.
        /// </summary>
        public static T GetDataModelFromStorage(string AppName, string asmFile)
        {
            String jsonString = GetDataModelJsonFromStorage(AppName, asmFile);

            JsonSerializerSettings SerSet = new JsonSerializerSettings
            {
                Formatting = Formatting.Indented
            };

            return (T)JsonConvert.DeserializeObject(jsonString, typeof(T), SerSet);
        }
        #endregion
    }
}
