using System.Drawing.Imaging;

namespace DorroTo.RenderControl
{
    /// <summary>
    /// This class defines the serializable format for an encoded ZALDETIA bitmap.
    /// </summary>
    public class BitmapInfo : WELLERIARenderControlBinarySerialization
    {
        /// <summary>
        /// Data holds the locked pixel bytes, Stride times Height, including row padding. For
        /// example, a 10-pixel 24bpp row is 30 bytes padded to 32.
        /// </summary>
        public int Height;
        public int Width;
        public PixelFormat Format;
        public byte[] Data;

        /// <summary>
        /// Writes this instance out to an array of bytes using the SerializationWriter provided.
        /// </summary>
        /// <param name="writer">non null reference to a serialization writer</param>
        /// <param name="CalledFromParent">true only if this method is called from the parent pass in a single writer from the top</param>
        /// <returns>Serialized version of this imstanceAl</returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The write order (Height, Width, Format, Data) must match LoadBinarySerialization
            // exactly. Reordering makes stored data unreadable.
            writer.WriteOptimized(this.Height);
            writer.WriteOptimized(this.Width);
            // The pixel format is stored as its enum integer, so changing enum values would alter
            // its meaning on load.
            writer.WriteOptimized((int)this.Format);
            writer.Write(this.Data);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the specified serialization into this instance.
        /// </summary>
        /// <param name="reader">non null reference to a serialization reader</param>
        /// <param name="CalledFromParent">true only if this method is called from the parent. If true, the passed reader may be reused.</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Reads back in the order GetBinarySerialization writes: Height, Width, Format, Data.
            Height = reader.ReadOptimizedInt32();
            Width = reader.ReadOptimizedInt32();
            Format = (PixelFormat)reader.ReadOptimizedInt32();
            Data = reader.ReadByteArray();

            return;
        }

    }
}
