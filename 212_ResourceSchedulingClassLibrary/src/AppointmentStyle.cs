/*
 * Chooses and edits the visual Style of an AppointmentObject from its type and status, and
 * supplies four fixed DateStyle brushes for day cells. GetStyle starts from the appointment's
 * current Style, or a light-blue/dark-blue default, and applies each matching rule in turn. Every
 * rule edits that same Style object and returns it, so later rules overwrite what earlier ones
 * set.
 */
using MindFusion.Drawing;
using MindFusion.Scheduling;
using MindFusion.Scheduling.WinForms;
using System;
using System.Drawing;
using Brush = MindFusion.Drawing.Brush;

namespace ResourceSchedulingClassLibrary
{
    public static class AppointmentStyle
    {
        /// <summary>
        /// Rules run in this order: type, confirmed, completed, cancelled, so Cancelled wins.
        /// Confirmed counts only with a ConfirmationDate other than MinValue. Because an existing
        /// Style is reused, a status with no matching rule leaves the colours from the previous
        /// call in place.
        /// </summary>
        public static Style GetStyle(AppointmentObject Appointment)
        {
            Style oStyle;

            if (Appointment.Style != null)
            {
                oStyle = Appointment.Style;
            }
            else
            {
                oStyle = ModifyStyle(new Style(), Color.LightBlue, Color.DarkBlue);
            }

            if (Appointment.Type == AppointmentType.Install)
                oStyle = InstallStyle(oStyle);
            if (Appointment.Type == AppointmentType.Service)
                oStyle = ServiceStyle(oStyle);
            if (Appointment.Status == AppointmentStatus.Confirmed && Appointment.ConfirmationDate != DateTime.MinValue)
                oStyle = ConfirmationStyle(oStyle);
            if (Appointment.Status == AppointmentStatus.Completed)
                oStyle = CompletedStyle(oStyle);
            if (Appointment.Status == AppointmentStatus.Cancelled)
                oStyle = CancelledStyle(oStyle);

            return oStyle;
        }
        
        public static Style ConfirmationStyle(Style style)
        {
            return ModifyStyle(style, Color.LightGreen, Color.Navy);
        }
        
        public static Style CompletedStyle(Style oStyle)
        {
            return ModifyStyle(oStyle, Color.PaleGoldenrod, Color.DarkGoldenrod);
        }
        
        public static Style CancelledStyle(Style oStyle)
        {
            oStyle = ModifyStyle(oStyle, Color.Coral, Color.Crimson);
            // Set after ModifyStyle, which would otherwise leave the header text black.
            oStyle.HeaderTextColor = Color.Crimson;
            return oStyle;
        }
        
        /// <summary>
        /// The Service and Install rules return the style unchanged.
        /// </summary>
        public static Style ServiceStyle(Style oStyle)
        {
            return oStyle;
        }
        
        public static Style InstallStyle(Style oStyle)
        {
            return oStyle;
        }
        
        private static Style ModifyStyle(Style oStyle, Image Image)
        {
            oStyle.Image = Image;
            return oStyle;
        }
        
        /// <summary>
        /// Text becomes opaque mid-grey (128,128,128). All four borders, the fill and the line take
        /// DarkColor, the brush is a 90-degree gradient from white to LightColor, and header text
        /// is reset to black.
        /// </summary>
        private static Style ModifyStyle(Style oStyle, Color LightColor, Color DarkColor)
        {
            oStyle.TextColor = Color.FromArgb(255, 128, 128, 128);
            oStyle.BorderTopColor = DarkColor;
            oStyle.BorderLeftColor = DarkColor;
            oStyle.BorderBottomColor = DarkColor;
            oStyle.BorderRightColor = DarkColor;
            oStyle.FillColor = DarkColor;
            oStyle.LineColor = DarkColor;
            oStyle.Brush = new LinearGradientBrush(Color.White, LightColor, 90);
            oStyle.HeaderTextColor = Color.Black;
            return oStyle;
        }

        /// <summary>
        /// Each of these four methods deserializes a fixed brush description into the style of a
        /// newly created DateStyle, so every call returns a separate object.
        /// </summary>
        public static DateStyle GreenDate()
        {
            DateStyle ds = new DateStyle();
            ds.Style.Brush = (Brush)GraphicObject.Deserialize(@"l:270;#FF90EE90;#FFFFFFFF;0;0;0;0;");
            return ds;
        }

        public static DateStyle YellowDate()
        {
            DateStyle ds = new DateStyle();
            ds.Style.Brush = (Brush)GraphicObject.Deserialize(@"l:270;#FFF0E68C;#FFFFFFFF;0;0;0;0;");
            return ds;
        }

        public static DateStyle RedDate()
        {
            DateStyle ds = new DateStyle();
            ds.Style.Brush = (Brush)GraphicObject.Deserialize(@"l:270;#FFF08080;#FFFFFFFF;0;0;0;0;");
            return ds;
        }

        public static DateStyle OrangeDate()
        {
            DateStyle ds = new DateStyle();
            ds.Style.Brush = (Brush)GraphicObject.Deserialize(@"l:270;#FFFFA500;#FFFFFFFF;0;0;0;0;");
            return ds;
        }
    }
}
