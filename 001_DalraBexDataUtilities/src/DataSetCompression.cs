using System.Data;
using System.IO;
using System.IO.Compression;
using System.Runtime.Serialization.Formatters.Binary;

namespace DalraBex.DataUtilities
{
    public class DataSetCompression
    {
        private DataSetCompression()
        {
        }
        public static byte[] CompressDataSet(DataSet ds)
        {
            // Set the RemotingFormat property to Binary
            ds.RemotingFormat = SerializationFormat.Binary;

            BinaryFormatter bf = new BinaryFormatter();
            MemoryStream ms = new MemoryStream();

            // Use the BinaryFormatter to serialize
            // the DataSet to the MemoryStream
            bf.Serialize(ms, ds);

            // Get the array from the stream
            byte[] bytDs = ms.ToArray();

            MemoryStream ms1 = new MemoryStream();
            DeflateStream ds1 = new DeflateStream(ms1, CompressionMode.Compress);

            // Compress and write the DataSet
            ds1.Write(bytDs, 0, bytDs.Length);
            ds1.Flush();

            // Close the streams
            ds1.Close();
            ms.Dispose();
            ds1.Dispose();

            // Get the compressed stream
            return ms1.ToArray();
        }
        public static DataSet DecompressDataSet(byte[] bytDs)
        {
            // Create a new DataSet
            DataSet ds = new DataSet();
            MemoryStream ms = new MemoryStream(bytDs);
            DeflateStream ds1 = new DeflateStream(ms, CompressionMode.Decompress);

            BinaryFormatter bf = new BinaryFormatter();
            bf.Binder = new DalraBex.Framework.KnownTypesBinder();

            // Deserialize the DataSet
            ds = (DataSet)bf.Deserialize(ds1);

            ds1.Close();
            ms.Close();
            ds1.Dispose();
            ms.Dispose();
            return ds;
        }
    }
}
