// Stand-in for the RaptorDB key-value store (not served by NuGet): the called members only. A store is one file
// (its path + ".kv") read whole on open and written back on Shutdown/Dispose when it was changed and not opened read-only.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace RaptorDB
{
    public class RaptorDB<T> : IDisposable
    {
        readonly string _file;
        readonly bool _readOnly;
        bool _dirty;
        protected readonly Dictionary<string, byte[]> Data = new Dictionary<string, byte[]>();

        protected RaptorDB(string path, bool readOnly)
        {
            _file = path + ".kv";
            _readOnly = readOnly;
            if (!File.Exists(_file)) return;
            using (var r = new BinaryReader(File.OpenRead(_file)))
                for (int n = r.ReadInt32(); n > 0; n--)
                    Data[r.ReadString()] = r.ReadBytes(r.ReadInt32());
        }

        public static RaptorDB<T> Open(string path) => new RaptorDB<T>(path, true);
        public static RaptorDB<T> Open(string path, bool allowDuplicates, bool readOnly) => new RaptorDB<T>(path, readOnly);

        public bool Get(T key, out byte[] value) => Data.TryGetValue(Convert.ToString(key), out value);

        public void Set(T key, byte[] value)
        {
            Data[Convert.ToString(key)] = value;
            _dirty = true;
        }

        public void Shutdown()
        {
            if (_readOnly || !_dirty) return;
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(_file)));
            using (var w = new BinaryWriter(File.Create(_file)))
            {
                w.Write(Data.Count);
                foreach (var kv in Data) { w.Write(kv.Key); w.Write(kv.Value.Length); w.Write(kv.Value); }
            }
            _dirty = false;
        }

        public void Dispose() => Shutdown();
    }

    public abstract class ARaptorDBString : RaptorDB<string>
    {
        protected ARaptorDBString(string path, bool readOnly) : base(path, readOnly) { }

        public bool Get(string key, out string value)
        {
            value = Get(key, out byte[] b) ? Encoding.UTF8.GetString(b) : null;
            return value != null;
        }

        public void Set(string key, string value) => Set(key, Encoding.UTF8.GetBytes(value));
    }

    public class RaptorDBString32 : ARaptorDBString
    {
        /// <summary>
        /// caseSensitive is ignored, so keys always match by exact case; RaptorDB's string store
        /// folds keys to one case when it is false.
        /// </summary>
        public RaptorDBString32(string path, bool caseSensitive, bool readOnly) : base(path, readOnly) { }
        public RaptorDBString32(string path, bool caseSensitive, bool allowDuplicates, bool readOnly) : base(path, readOnly) { }
    }
}
