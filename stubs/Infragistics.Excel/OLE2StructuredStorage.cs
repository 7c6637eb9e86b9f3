// Plain stand-in for part of a spreadsheet library that can't be had: the compound-file (OLE2
// structured storage) container that an .xls file is. Both kinds of provider hand on to the
// OpenMcdf package, which writes compound files in managed code on every platform.

using System.IO;
using OpenMcdf;

namespace Infragistics.Excel
{
    public class OLE2StructuredStorage
    {
        public enum StorageProviderType
        {
            Managed,
            Ole2
        }

        private OLE2StructuredStorage()
        {
        }

        public static OLE2StructuredStorage GetImplementation(StorageProviderType type)
        {
            return new OLE2StructuredStorage();
        }

        // Makes the file a compound file holding one stream of the given name and data.
        public void CreateFileWithStream(string fileName, string streamName, byte[] data)
        {
            using (RootStorage root = RootStorage.Create(fileName, Version.V3, StorageModeFlags.None))
                WriteStream(root, streamName, data);
        }

        // As above, into the given stream, which is closed afterwards.
        public void CreateFileWithStream(Stream stream, string streamName, byte[] data)
        {
            using (RootStorage root = RootStorage.Create(stream, Version.V3, StorageModeFlags.None))
                WriteStream(root, streamName, data);
        }

        private static void WriteStream(RootStorage root, string streamName, byte[] data)
        {
            using (CfbStream stream = root.CreateStream(streamName))
                stream.Write(data, 0, data.Length);
        }
    }
}
