// Stand-in for AODL: the zip container of an OpenDocument file. The mimetype entry comes first and stored
// (uncompressed), as OpenDocument requires; the other entries are deflated.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text;

namespace AODL.Document
{
    internal sealed class PackageWriter : IDisposable
    {
        private struct Entry
        {
            public byte[] Name;
            public ushort Method;
            public uint Crc;
            public int Size, StoredSize;
            public long Offset;
        }

        private static readonly uint[] CrcTable = MakeCrcTable();
        private readonly Stream mOutput;
        private readonly BinaryWriter mWriter;
        private readonly List<Entry> mEntries = new List<Entry>();
        private readonly ushort mTime, mDate;

        public PackageWriter(Stream output)
        {
            mOutput = output;
            mWriter = new BinaryWriter(output, Encoding.UTF8);
            var now = DateTime.Now;
            mTime = (ushort)((now.Hour << 11) | (now.Minute << 5) | (now.Second / 2));
            mDate = (ushort)(((now.Year - 1980) << 9) | (now.Month << 5) | now.Day);
        }

        public void Add(string name, byte[] data, bool compress)
        {
            var stored = data;
            if (compress)
            {
                var ms = new MemoryStream();
                using (var d = new DeflateStream(ms, CompressionLevel.Optimal, true)) d.Write(data, 0, data.Length);
                stored = ms.ToArray();
            }
            var e = new Entry
            {
                Name = Encoding.UTF8.GetBytes(name), Method = (ushort)(compress ? 8 : 0), Crc = Crc32(data),
                Size = data.Length, StoredSize = stored.Length, Offset = mOutput.Position
            };
            mWriter.Write(0x04034b50u);
            WriteCommon(e);
            mWriter.Write(e.Name);
            mWriter.Write(stored);
            mEntries.Add(e);
        }

        // Version needed, flags, method, time, date, CRC, sizes, name length, extra length.
        private void WriteCommon(Entry e)
        {
            mWriter.Write((ushort)20);
            mWriter.Write((ushort)0);
            mWriter.Write(e.Method);
            mWriter.Write(mTime);
            mWriter.Write(mDate);
            mWriter.Write(e.Crc);
            mWriter.Write(e.StoredSize);
            mWriter.Write(e.Size);
            mWriter.Write((ushort)e.Name.Length);
            mWriter.Write((ushort)0);
        }

        /// <summary>Writes the central directory and closes the file.</summary>
        public void Dispose()
        {
            long start = mOutput.Position;
            foreach (var e in mEntries)
            {
                mWriter.Write(0x02014b50u);
                mWriter.Write((ushort)20);
                WriteCommon(e);
                mWriter.Write((ushort)0); // comment length
                mWriter.Write((ushort)0); // disk
                mWriter.Write((ushort)0); // internal attributes
                mWriter.Write(0u);        // external attributes
                mWriter.Write((uint)e.Offset);
                mWriter.Write(e.Name);
            }
            long end = mOutput.Position;
            mWriter.Write(0x06054b50u);
            mWriter.Write((ushort)0);
            mWriter.Write((ushort)0);
            mWriter.Write((ushort)mEntries.Count);
            mWriter.Write((ushort)mEntries.Count);
            mWriter.Write((uint)(end - start));
            mWriter.Write((uint)start);
            mWriter.Write((ushort)0);
            mWriter.Dispose();
        }

        private static uint[] MakeCrcTable()
        {
            var table = new uint[256];
            for (uint n = 0; n < 256; n++)
            {
                uint c = n;
                for (int k = 0; k < 8; k++) c = (c & 1) != 0 ? 0xEDB88320 ^ (c >> 1) : c >> 1;
                table[n] = c;
            }
            return table;
        }

        private static uint Crc32(byte[] data)
        {
            uint c = 0xFFFFFFFF;
            foreach (var b in data) c = CrcTable[(c ^ b) & 0xFF] ^ (c >> 8);
            return c ^ 0xFFFFFFFF;
        }
    }
}
