/*
 * Contract every drawable primitive implements: it reports its kind, bounding rectangle and end
 * coordinates, draws itself to a GDI+ Graphics or appends DXF text, and saves or loads itself as a
 * string or through XML. It also carries a draw order, a multi-level BOM list and a store of
 * custom tag/value drawing information.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Text;
using System.Xml;

namespace DorroTo.RenderControl.Primes {
    public interface IDrawItems {
        RectangleF GetThisPrimeRect();

        PrimeTypes PrimeType { get; }

        bool DrawThisPrimeGraphics(Graphics graph, RenderParams oRP, bool fHot);

        /// <summary>
        /// The builder is passed by ref, so an implementation may append to or replace the caller's
        /// instance; the second overload also takes the layer name.
        /// </summary>
        void DrawThisPrimeDXF(ref StringBuilder sb);

        void DrawThisPrimeDXF(ref StringBuilder sb, string LayerName);

        uint GenerateHashCode();

        float X1 { get; }

        float Y1 { get; }

        float X2 { get; }

        float Y2 { get; }

        string GetSerialization();

        void GetSerialization(XmlWriter myXmlTextWriter);

        void LoadSerialization(string serializedData);

        void LoadSerialization(XmlNode workNode);

        ArrayList MultiLevelBOM { get; set; }

        Int32 DrawOrder { get; set; }

        Boolean CustomDrawingInformationContainsTag(String CustomInformationTag);

        String GetCustomDrawingInformationValue(String CustomInformationTag);

        Boolean AddCustomDrawingInformation(String CustomInformationTag, String CustomInformationValue);

        Boolean UpdateCustomDrawingInformation(String CustomInformationTag, String CustomInformationValue);

        Boolean AddOrUpdateCustomDrawingInformation(String CustomInformationTag, String CustomInformationValue);

        Boolean RemoveCustomDrawingInformation(String CustomInformationTag);

        Boolean ClearCustomDrawingInformation();
    }
}
