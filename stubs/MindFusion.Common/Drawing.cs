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

        protected static Color ParseColor(string text)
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
        /// <summary>From a color's text form, "#AARRGGBB".</summary>
        public SolidBrush(string color) { Color = ParseColor(color); }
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

    public class HatchBrush : Brush
    {
        public HatchBrush(System.Drawing.Drawing2D.HatchStyle hatchStyle, Color foreColor, Color backColor)
        {
            HatchStyle = hatchStyle;
            ForeColor = foreColor;
            BackColor = backColor;
        }

        public System.Drawing.Drawing2D.HatchStyle HatchStyle { get; set; }
        public Color ForeColor { get; set; }
        public Color BackColor { get; set; }
    }

    /// <summary>A pen: color, width and dash style; the text form is "brush-kind/#AARRGGBB/width/...".</summary>
    public class Pen : GraphicObject
    {
        public Pen(Color color, float width)
        {
            Color = color;
            Width = width;
        }

        public Pen(string text)
        {
            string[] parts = text.Split('/');
            Color = parts.Length > 1 && parts[1].Length > 0 ? ParseColor(parts[1]) : Color.Black;
            float width;
            Width = parts.Length > 2 && float.TryParse(parts[2], NumberStyles.Float, CultureInfo.InvariantCulture, out width) ? width : 1;
        }

        public Color Color { get; set; }
        public float Width { get; set; }
        public System.Drawing.Drawing2D.DashStyle DashStyle { get; set; }
        public float[] DashPattern { get; set; }
    }
}
