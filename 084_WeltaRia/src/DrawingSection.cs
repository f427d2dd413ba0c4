namespace WeltaRia
{
    /// <summary>
    /// One section of a drawing: which DrawMe number draws it, and whether it draws into the
    /// object's primary prime container. The library lists the sections a window group offers; each
    /// has a display name and order, whether it is saved to the line item (and is the line's primary
    /// drawing), and what kind of picture it is (3D, web 3D, parametric, a product photo).
    /// </summary>
    public class DrawingSection
    {
        public DrawingSection()
        {
        }

        public DrawingSection(int drawMeNumber, string displayName, bool saveToLineItem = false, bool primaryOnLineItem = false,
            bool is3D = false, bool isWeb3D = false, bool runParametric = false)
        {
            DrawMeNumber = drawMeNumber;
            DisplayName = displayName;
            SaveToLineItem = saveToLineItem;
            PrimaryOnLineItem = primaryOnLineItem;
            Is3D = is3D;
            IsWeb3D = isWeb3D;
            RunParametric = runParametric;
        }

        public int DrawMeNumber { get; set; }
        public bool DrawsIntoPrimaryPC { get; set; }
        public string DisplayName { get; set; }
        public int DisplayOrder { get; set; }
        public bool SaveToLineItem { get; set; }
        public bool PrimaryOnLineItem { get; set; }
        public bool Is3D { get; set; }
        public bool IsWeb3D { get; set; }
        public bool RunParametric { get; set; }
        /// <summary>A photo of the product rather than a drawing of the configuration.</summary>
        public bool IsProductPhoto { get; set; }
        /// <summary>The detail drawing the section shows, for detail drawings.</summary>
        public int DetailsDrawingsID { get; set; }
        /// <summary>What kind of section it is: a photo, the line's primary drawing, or another drawing.</summary>
        public DrawingSectionType Type
        {
            get { return IsProductPhoto ? DrawingSectionType.Photo : (PrimaryOnLineItem ? DrawingSectionType.Primary : DrawingSectionType.Drawing); }
        }
        /// <summary>The units the drawing shows, as written on the line item's drawing.</summary>
        public string WindowDisplayString { get; set; }
        /// <summary>The section's own 3D model, when it shows one; the drawing logic draws the window's assigned image only
        /// when the section holds neither a model nor an image.</summary>
        public object TELDATORModel { get; set; }
        /// <summary>The section's own picture, when it shows one.</summary>
        public System.Drawing.Image Image { get; set; }
        /// <summary>The name of that picture; drawings of the same name and picture are shown once.</summary>
        public string ImageName { get; set; }
        /// <summary>The windows a model or picture drawing shows (the drawing logic merges equal drawings' windows).</summary>
        public System.Collections.ArrayList Windows { get; set; } = new System.Collections.ArrayList();
        /// <summary>A design point detail drawing, which the drawing logic fills instead of drawing by DrawMe number.</summary>
        public bool DesignPointDetail { get; set; }
        /// <summary>Whether the configurator's standard rule decides if this drawing shows its dimensions; else HideDimensionLinesOnDEC does.</summary>
        public bool UseStandardLogicForWhetherToDisplayDimensions { get; set; }
        public bool HideDimensionLinesOnDEC { get; set; }

        /// <summary>The application's default drawing: DrawMe number 0, saved to the line item.</summary>
        public static DrawingSection GetApplicationDefault(string displayName, int displayOrder)
        {
            return new DrawingSection(0, displayName, true, false) { DisplayOrder = displayOrder, DrawsIntoPrimaryPC = true };
        }

        public override string ToString()
        {
            return DisplayName;
        }
    }
}
