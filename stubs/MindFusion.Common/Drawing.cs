// Stand-in for MindFusion's drawing classes: brushes and their text form ("l:angle;#start;#end;..." for a
// linear gradient, "s:#color" for a solid brush), written from the callers in this suite.
using System;
using System.Drawing;
using System.Globalization;

namespace MindFusion.Drawing
{
    public abstract class GraphicObject
    {
        /// <summary>Rebuilds a brush from its text form; an unknown kind gives null.</summary>
        public static GraphicObject Deserialize(string text)
        {
            string[] parts = text.Split(';');
            int colon = parts[0].IndexOf(':');
            string kind = colon < 0 ? parts[0] : parts[0].Substring(0, colon);
            switch (kind)
            {
                case "l":
                    float angle = float.Parse(parts[0].Substring(colon + 1), CultureInfo.InvariantCulture);
                    return new LinearGradientBrush(ParseColor(parts[1]), ParseColor(parts[2]), angle);
                case "s":
                    return new SolidBrush(ParseColor(parts[0].Substring(colon + 1)));
                default:
                    return null;
            }
        }

        private static Color ParseColor(string text)
        {
            return Color.FromArgb(int.Parse(text.TrimStart('#'), NumberStyles.HexNumber, CultureInfo.InvariantCulture));
        }
    }

    public abstract class Brush : GraphicObject
    {
        public static new Brush Deserialize(string text)
        {
            return (Brush)GraphicObject.Deserialize(text);
        }
    }

    public class SolidBrush : Brush
    {
        public SolidBrush(Color color) { Color = color; }
        public Color Color { get; set; }
    }

    public class LinearGradientBrush : Brush
    {
        public LinearGradientBrush(Color startColor, Color endColor, float angle)
        {
            StartColor = startColor;
            EndColor = endColor;
            Angle = angle;
        }

        public Color StartColor { get; set; }
        public Color EndColor { get; set; }
        public float Angle { get; set; }
    }
}
