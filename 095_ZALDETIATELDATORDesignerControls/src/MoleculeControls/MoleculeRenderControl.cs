/*
 * A WinForms user control that draws a molecule of atoms, orbiting electrons and labels in a y-up
 * world space, and lets the user select, drag, pan and zoom them. Painting composes one chain of
 * matrices: centring on the drawing area, zoom, pan offset, an auto-fit scale and translation
 * derived from the molecule's bounds, and a vertical mirror. The same chain, inverted, turns mouse
 * positions into world points for hit tests and drags. Selection is held in one mixed list plus
 * per-type lists rebuilt from it, and clicks and SetSelectedElements raise SelectionChanged. A 10
 * ms timer repaints continuously, so input handlers only change state and never invalidate.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

using ZALDETIA.TELDATORDesigner.Controls.MoleculeControls.Elements;

namespace ZALDETIA.TELDATORDesigner.Controls.MoleculeControls
{
    public partial class MoleculeRenderControl : UserControl
    {
        #region Delegate Declarations

        /// <summary>
        /// Signature of SelectionChanged; it is raised with empty EventArgs, so handlers read the
        /// selection back from the control's properties.
        /// </summary>
        public delegate void SelectionChangedHandler(object sender, EventArgs e);

        #endregion

        #region Type Declarations

        /// <summary>
        /// Summary built by GetSelectionDetails; every flag starts false and is set only when its
        /// condition holds.
        /// </summary>
        public struct SelectionDetails
        {
            public bool IsAtomSelected;
            public bool IsElectronSelected;
            public bool IsLabelSelected;
            /// <summary>
            /// True when the mixed list holds more than one element, whatever their types.
            /// </summary>
            public bool MultipleElementsSelected;
            /// <summary>
            /// Each "only" flag is true only when that type is present and its count equals the
            /// mixed list's count.
            /// </summary>
            public bool AtomsOnlySelected;
            public bool ElectronsOnlySelected;
            public bool LabelsOnlySelected;
            /// <summary>
            /// Set only when at least one atom is selected, so it stays false with no atoms.
            /// </summary>
            public bool AllSelectedAtomNamesSame;
        }

        /// <summary>
        /// Chooses which bottom-docked entry control is shown; UpdateValueEntryControls maps each
        /// value to visibility and combo style.
        /// </summary>
        public enum ValueEntryMethods
        {
            None,
            FreeEntry,
            DropDownOnly,
            DropDownFreeEntry
        }

        #endregion

        #region Event Declarations

        public event SelectionChangedHandler SelectionChanged;

        #endregion

        #region Member Variables

            /// <summary>
            /// Starts as None, which matches the hidden text box and combo box set up by the
            /// designer.
            /// </summary>
            ValueEntryMethods oValueEntryMethod;

            /// <summary>
            /// Root atoms that are drawn and hit-tested in order; atoms reached only through an
            /// electron bond are drawn and hit-tested through that electron instead.
            /// </summary>
            BindingList<AtomMoleculeElement> oAtoms = new BindingList<AtomMoleculeElement>();

            /// <summary>
            /// Mixed selection; the three typed lists below are rebuilt from it on every click and
            /// in SetSelectedElements.
            /// </summary>
            List<APhysicalMoleculeElement> oSelectedElements = new List<APhysicalMoleculeElement>();
            List<AtomMoleculeElement> oSelectedAtoms = new List<AtomMoleculeElement>();
            List<ElectronMoleculeElement> oSelectedElectrons = new List<ElectronMoleculeElement>();
            List<LabelElement> oSelectedLabels = new List<LabelElement>();

            /// <summary>
            /// World-space anchor of the current left drag; each mouse move shifts the selection by
            /// the difference from this point and then replaces it.
            /// </summary>
            PointF oLastLocationMovePoint = new PointF();

            float fZoomFactor = 1.0f;
            /// <summary>
            /// Refreshed from every key event in the control and both entry controls; Ctrl adds
            /// clicks to the selection and Shift pulls in bonded elements.
            /// </summary>
            bool bCtrlKeyDown = false;
            bool bShiftKeyDown = false;
            /// <summary>
            /// Raised while code loads label text into the text box so TextChanged does not write
            /// it back to the labels.
            /// </summary>
            bool bSettingTextReader = false;
            /// <summary>
            /// Screen-pixel position of the last middle-button event while panning.
            /// </summary>
            PointF oPanStart = new PointF();
            /// <summary>
            /// Accumulated pan offset; it sits before the zoom in the transform chain, so one pixel
            /// of mouse travel moves the view by ZoomFactor pixels.
            /// </summary>
            PointF oCenteringVector = new PointF(0.0f, 0.0f);

            /// <summary>
            /// Key and text pairs bound to the combo box; the key goes to a label's Value and the
            /// text to its Text.
            /// </summary>
            BindingList<KeyValuePair<object, string>> oAvailableDropDownValues = new BindingList<KeyValuePair<object, string>>();
            /// <summary>
            /// Items placed under Options in the context menu; the submenu is rebuilt from this
            /// list each time the menu opens.
            /// </summary>
            List<ToolStripMenuItem> oMenuOptions = new List<ToolStripMenuItem>();

        #endregion

        #region Constructors

        public MoleculeRenderControl()
        {
            InitializeComponent();

            // DisplayMember and ValueMember name the Value and Key properties of KeyValuePair, so
            // the list shows the text and SelectedValue yields the key.
            cbxCurrent.DataSource = AvailableDropDownValues;
            cbxCurrent.DisplayMember = "Value";
            cbxCurrent.ValueMember = "Key";

            // The wheel is hooked on all three controls because a click moves focus to an entry
            // control, which then receives the wheel events; each one zooms.
            this.MouseWheel += new MouseEventHandler(MoleculeRenderControl_MouseWheel);
            tbxTextReader.MouseWheel += new MouseEventHandler(tbxTextReader_MouseWheel);
            cbxCurrent.MouseWheel += new MouseEventHandler(cbxCurrent_MouseWheel);
        }

        #endregion

        #region Properties

        public BindingList<AtomMoleculeElement> Atoms
        {
            get { return oAtoms; }
        }

        public float ZoomFactor
        {
            get { return fZoomFactor; }
            set { fZoomFactor = value; }
        }

        /// <summary>
        /// The drawing area spans the full control width.
        /// </summary>
        public int WidthBounds
        {
            get { return this.Width; }
        }

        /// <summary>
        /// Height above the bottom-docked splitter, which leaves out the entry controls docked
        /// below it.
        /// </summary>
        public int HeightBounds
        {
            get { return splitter1.Location.Y; }
        }

        /// <summary>
        /// Returns the live list; code that edits it directly leaves the typed lists unchanged and
        /// raises no SelectionChanged.
        /// </summary>
        public List<APhysicalMoleculeElement> SelectedElements
        {
            get { return oSelectedElements; }
        }

        public List<AtomMoleculeElement> SelectedAtoms
        {
            get { return oSelectedAtoms; }
        }

        public List<ElectronMoleculeElement> SelectedElectrons
        {
            get { return oSelectedElectrons; }
        }

        public List<LabelElement> SelectedLables
        {
            get { return oSelectedLabels; }
        }

        public BindingList<KeyValuePair<object, string>> AvailableDropDownValues
        {
            get { return oAvailableDropDownValues; }
        }

        public List<ToolStripMenuItem> MenuOptions
        {
            get { return oMenuOptions; }
        }

        public ValueEntryMethods ValueEntryMethod
        {
            get { return oValueEntryMethod; }
            set 
            { 
                // Stores first, because UpdateValueEntryControls reads the property back to decide
                // what to show.
                oValueEntryMethod = value;
                UpdateValueEntryControls();
            }
        }

        #endregion

        #region Draw Methods

        /// <summary>
        /// Clears, turns on anti-aliasing and applies the world transform before any element is
        /// drawn, so every element coordinate below is in world units.
        /// </summary>
        protected virtual void Draw(Graphics SourceGraphics)
        {
            try
            {
                SourceGraphics.Clear(this.BackColor);

                SourceGraphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;

                ApplyWorldTransforms(SourceGraphics);

                DrawElements(SourceGraphics);
            }
            catch (Exception e1)
            {
                // Cannot draw... need lowest level silent fail
            }
        }

        /// <summary>
        /// Only root atoms are iterated; their electrons, bonded atoms and labels are reached by
        /// recursion from DrawAtom.
        /// </summary>
        protected virtual void DrawElements(Graphics SourceGraphics)
        {
            foreach (AtomMoleculeElement ElementAtom in oAtoms)
            {
                DrawAtom(SourceGraphics, ElementAtom);
            }
        }

        /// <summary>
        /// Draws the atom as a circle centred on Location, red when selected, then its name
        /// upright, then its electrons on top of it.
        /// </summary>
        protected virtual void DrawAtom(Graphics SourceGraphics, AtomMoleculeElement SourceAtom)
        {
            SourceGraphics.DrawArc(new Pen(Color.Black, 5f), SourceAtom.Location.X - (SourceAtom.Diameter / 2), SourceAtom.Location.Y - (SourceAtom.Diameter / 2), SourceAtom.Diameter, SourceAtom.Diameter, 0, 360);

            // Atoms are matched by ID, not by reference as electrons and labels are, so a
            // different object with the same ID also shows as selected.
            bool bFoundSelected = false;
            foreach (APhysicalMoleculeElement SelectedElement in oSelectedElements)
            {
                if ((SelectedElement.ID == SourceAtom.ID))
                {
                    bFoundSelected = true;
                    break;
                }
            }

            if (bFoundSelected)
            {
                SourceGraphics.FillEllipse(Brushes.Red, SourceAtom.Location.X - (SourceAtom.Diameter / 2), SourceAtom.Location.Y - (SourceAtom.Diameter / 2), SourceAtom.Diameter, SourceAtom.Diameter);
            }
            else
            {
                SourceGraphics.FillEllipse(SourceAtom.FillBrush, SourceAtom.Location.X - (SourceAtom.Diameter / 2), SourceAtom.Location.Y - (SourceAtom.Diameter / 2), SourceAtom.Diameter, SourceAtom.Diameter);
            }

            // The world transform is mirrored, so text would appear upside down; mirroring again
            // after shifting by -2y keeps the point (x, y) at the same world spot while glyphs
            // read upright. For y = 10, local y 10 becomes -10, then 10 after the mirror.
            SourceGraphics.MultiplyTransform(GetMirroringMatrix());
            SourceGraphics.TranslateTransform(0, -(SourceAtom.Location.Y * 2));

            SizeF DisplayStringSize = SourceGraphics.MeasureString(SourceAtom.Name, new Font("Arial", 10, FontStyle.Bold));
            SourceGraphics.DrawString(SourceAtom.Name, new Font("Arial", 10, FontStyle.Bold), Brushes.White, new PointF(SourceAtom.Location.X - (DisplayStringSize.Width / 2), SourceAtom.Location.Y - (DisplayStringSize.Height / 2)));

            // Undoes the text transform in reverse order; the mirror is its own inverse, so the
            // world transform is restored exactly.
            SourceGraphics.TranslateTransform(0, (SourceAtom.Location.Y * 2));
            SourceGraphics.MultiplyTransform(GetMirroringMatrix());

            // Electrons are drawn after their atom so they sit on top of it, which matches the hit
            // test preferring electrons over the atom.
            foreach (ElectronMoleculeElement AtomElectron in SourceAtom.Electrons)
            {
                DrawElectron(SourceGraphics, AtomElectron);
            }
        }

        protected virtual void DrawElectron(Graphics SourceGraphics, ElectronMoleculeElement SourceElectron)
        {
            // Electrons are placed through GetLocation rather than a stored Location, since their
            // position follows the parent atom and orbital angle.
            PointF ElectronLocation = SourceElectron.GetLocation();
            SourceGraphics.DrawArc(new Pen(Color.Black, 5f), ElectronLocation.X - (SourceElectron.Diameter / 2), ElectronLocation.Y - (SourceElectron.Diameter / 2), SourceElectron.Diameter, SourceElectron.Diameter, 0, 360);

            if (oSelectedElements.Contains(SourceElectron))
            {
                SourceGraphics.FillEllipse(Brushes.Red, ElectronLocation.X - (SourceElectron.Diameter / 2), ElectronLocation.Y - (SourceElectron.Diameter / 2), SourceElectron.Diameter, SourceElectron.Diameter);
            }
            else
            {
                SourceGraphics.FillEllipse(SourceElectron.FillBrush, ElectronLocation.X - (SourceElectron.Diameter / 2), ElectronLocation.Y - (SourceElectron.Diameter / 2), SourceElectron.Diameter, SourceElectron.Diameter);
            }

            // The name appears only for bonded electrons; the +Diameter/2 offsets, through the
            // mirror, centre it on the electron's lower-right rim on screen.
            if (SourceElectron.BondedAtom != null)
            {
                SourceGraphics.MultiplyTransform(GetMirroringMatrix());
                SourceGraphics.TranslateTransform(0, -(ElectronLocation.Y * 2));

                SizeF DisplayStringSize = SourceGraphics.MeasureString(SourceElectron.Name, new Font("Arial", 10, FontStyle.Bold));
                SourceGraphics.DrawString(SourceElectron.Name, new Font("Arial", 10, FontStyle.Bold), Brushes.White, new PointF(ElectronLocation.X + (SourceElectron.Diameter / 2) - (DisplayStringSize.Width / 2), ElectronLocation.Y + (SourceElectron.Diameter / 2) - (DisplayStringSize.Height / 2)));

                SourceGraphics.TranslateTransform(0, (ElectronLocation.Y * 2));
                SourceGraphics.MultiplyTransform(GetMirroringMatrix());
            }

            // The bond line is drawn before the bonded atom, so the atom covers the line's end;
            // DrawAtom then draws that atom's own electrons, continuing the chain.
            if (SourceElectron.BondedAtom != null)
            {
                SourceGraphics.DrawLine(new Pen(Color.Black, 1), ElectronLocation, SourceElectron.BondedAtom.Location);
                DrawAtom(SourceGraphics, SourceElectron.BondedAtom);
            }

            if (SourceElectron.BondedLabel != null)
            {
                SourceGraphics.DrawLine(new Pen(Color.Black, 1), ElectronLocation, SourceElectron.BondedLabel.Location);
                DrawLabel(SourceGraphics, SourceElectron.BondedLabel);         
            }
        }

        /// <summary>
        /// Draws the label as a rectangle centred on its location, red when selected, with its text
        /// and any bonded electron's name kept upright through the same mirror trick as DrawAtom.
        /// </summary>
        protected virtual void DrawLabel(Graphics SourceGraphics, LabelElement SourceLabel)
        {
            PointF LabelLocation = SourceLabel.GetLocation();
            SizeF LabelSize = SourceLabel.GetSize();

            SourceGraphics.DrawRectangle(new Pen(Color.Black, 5f), LabelLocation.X - (LabelSize.Width / 2), LabelLocation.Y - (LabelSize.Height / 2), LabelSize.Width, LabelSize.Height);

            if (oSelectedElements.Contains(SourceLabel))
            {
                SourceGraphics.FillRectangle(Brushes.Red, LabelLocation.X - (LabelSize.Width / 2), LabelLocation.Y - (LabelSize.Height / 2), LabelSize.Width, LabelSize.Height);
            }
            else
            {
                SourceGraphics.FillRectangle(SourceLabel.FillBrush, LabelLocation.X - (LabelSize.Width / 2), LabelLocation.Y - (LabelSize.Height / 2), LabelSize.Width, LabelSize.Height);
            }

            SourceGraphics.MultiplyTransform(GetMirroringMatrix());
            SourceGraphics.TranslateTransform(0, -(LabelLocation.Y * 2));

            SizeF DisplayStringSize = SourceGraphics.MeasureString(SourceLabel.Text, new Font("Arial", 10, FontStyle.Regular));
            // Text starts at the box's top-left corner on screen, because the mirrored frame maps
            // the local top edge back onto the world top edge.
            SourceGraphics.DrawString(SourceLabel.Text, new Font("Arial", 10, FontStyle.Regular), Brushes.Black, LabelLocation.X - (LabelSize.Width / 2), LabelLocation.Y - (LabelSize.Height / 2));

            SourceGraphics.TranslateTransform(0, (LabelLocation.Y * 2));
            SourceGraphics.MultiplyTransform(GetMirroringMatrix());
        
            // The bonded electron's name is placed one text height above the box in light grey; in
            // the mirrored frame, subtracting the height moves it up on screen.
            if (SourceLabel.BondedElectron != null)
            {
                SourceGraphics.MultiplyTransform(GetMirroringMatrix());
                SourceGraphics.TranslateTransform(0, -(LabelLocation.Y * 2));
                
                SizeF DisplayStringSize2 = SourceGraphics.MeasureString(SourceLabel.BondedElectron.Name, new Font("Arial", 10, FontStyle.Bold));
                SourceGraphics.DrawString(SourceLabel.BondedElectron.Name, new Font("Arial", 10, FontStyle.Bold), Brushes.LightGray, new PointF(LabelLocation.X - (LabelSize.Width / 2), LabelLocation.Y - (LabelSize.Height / 2) - DisplayStringSize2.Height));

                SourceGraphics.TranslateTransform(0, (LabelLocation.Y * 2));
                SourceGraphics.MultiplyTransform(GetMirroringMatrix());
            }
}

        /// <summary>
        /// MultiplyTransform prepends, so a world point passes through these in reverse: mirror,
        /// auto-fit translate, auto-fit scale, pan, zoom, then view centring. GetConversionMatrix
        /// builds the same chain for mouse conversion, so the two must change together.
        /// </summary>
        protected virtual void ApplyWorldTransforms(Graphics SourceGraphics)
        {
            RectangleF OverallBounds = GetOverallBounds();

            SourceGraphics.MultiplyTransform(GetViewTranslationMatrix());
            SourceGraphics.MultiplyTransform(GetZoomFactorMatrix());
            SourceGraphics.MultiplyTransform(GetCenteringMatrix());
            SourceGraphics.MultiplyTransform(GetAutoFocusScaleMatrix(OverallBounds));
            SourceGraphics.MultiplyTransform(GetAutoFocusTranslateMatrix(OverallBounds));
            SourceGraphics.MultiplyTransform(GetMirroringMatrix());
        }

        /// <summary>
        /// Puts the world origin at the centre of the drawing area above the splitter.
        /// </summary>
        private Matrix GetViewTranslationMatrix()
        {
            Matrix ViewTranslate = new Matrix();
            ViewTranslate.Translate(WidthBounds/2, HeightBounds/2);
            return ViewTranslate;
        }

        /// <summary>
        /// Picks one uniform scale that fits the molecule's bounds in the area while keeping its
        /// aspect ratio. Height is negative in these bounds, hence Math.Abs. Example: bounds 200 by
        /// 100 in a 500 by 400 area gives 2 &gt; 1.25, so it fits by width at 2.5 and the height
        /// becomes 250.
        /// </summary>
        private Matrix GetAutoFocusScaleMatrix(RectangleF SourceBounds)
        {

            Matrix AutoFocusScale = new Matrix();
            if (SourceBounds.Width > Math.Abs(SourceBounds.Height))
            {
                if ((((float)SourceBounds.Width) / Math.Abs(SourceBounds.Height)) > (((float)WidthBounds) / HeightBounds))
                {
                    // largest fit is by width
                    AutoFocusScale.Scale(Math.Abs(WidthBounds / SourceBounds.Width), Math.Abs(WidthBounds / SourceBounds.Width));
                }
                else
                {
                    // largest fit is by height
                    AutoFocusScale.Scale(Math.Abs(HeightBounds / SourceBounds.Height), Math.Abs(HeightBounds / SourceBounds.Height));
                }
            }
            else
            {
                // When the molecule is at least as tall as it is wide, fit by height if its height
                // to width ratio exceeds the area's, and by width otherwise.
                if ((Math.Abs(SourceBounds.Height) / SourceBounds.Width) > (((float)HeightBounds) / WidthBounds))
                {
                    // largest fit is by height
                    AutoFocusScale.Scale(Math.Abs(HeightBounds / SourceBounds.Height), Math.Abs(HeightBounds / SourceBounds.Height));
                }
                else
                {
                    // largest fit is by width
                    AutoFocusScale.Scale(Math.Abs(WidthBounds / SourceBounds.Width), Math.Abs(WidthBounds / SourceBounds.Width));
                }
            }

            return AutoFocusScale;
        }

        /// <summary>
        /// Moves the centre of the bounds to the origin after mirroring. Bottom is the smallest Y,
        /// so Bottom + |Height|/2 is the middle Y. For Y from 5 to 25, a mirrored y of -15 plus 15
        /// gives 0.
        /// </summary>
        private Matrix GetAutoFocusTranslateMatrix(RectangleF SourceBounds)
        {
            Matrix AutoFocusTranslate = new Matrix();
            AutoFocusTranslate.Translate(-(SourceBounds.Left + Math.Abs(SourceBounds.Width) / 2), SourceBounds.Bottom + Math.Abs(SourceBounds.Height) / 2);
            return AutoFocusTranslate;
        }

        /// <summary>
        /// Negates Y so world coordinates grow upward on screen; applying it twice restores the
        /// original transform.
        /// </summary>
        private Matrix GetMirroringMatrix()
        {
            return new Matrix(1.0f, 0.0f, 0.0f, -1.0f, 0.0f, 0.0f);
        }

        private Matrix GetZoomFactorMatrix()
        {
            Matrix ZoomFactorMatrix = new Matrix();
            // Uniform zoom about the origin that is later moved to the area centre, so zooming
            // stays centred on the view.
            ZoomFactorMatrix.Scale(ZoomFactor, ZoomFactor);
            return ZoomFactorMatrix;
        }

        private Matrix GetCenteringMatrix()
        {
            Matrix CenteringVectorMatrix = new Matrix();
            // Pan offset, applied after the auto-fit scale, so it is in screen pixels before zoom.
            CenteringVectorMatrix.Translate(oCenteringVector.X, oCenteringVector.Y);
            return CenteringVectorMatrix;
        }

        #endregion

        #region Coordinate Conversion Methods
        
        /// <summary>
        /// Inverts a copy so the original matrix is left unchanged.
        /// </summary>
        private Matrix InvertMatrix(Matrix SourceMatrix)
        {
            Matrix RetVal = SourceMatrix.Clone();
            RetVal.Invert();
            return RetVal;
        }

        /// <summary>
        /// Returns the vector's angle in [0, 2π) by shifting Math.Atan by quadrant. Example: (-1,
        /// 1) gives -π/4 + π = 3π/4, and (1, -1) gives -π/4 + 2π = 7π/4. With X = 0 the float
        /// division yields ±infinity, giving π/2 or 3π/2.
        /// </summary>
        private double GetVectorArcTan(PointF SourceVector)
        {
            if (SourceVector.X < 0 && SourceVector.Y >= 0)
            {
                return Math.Atan(SourceVector.Y / SourceVector.X) + (2 * Math.PI) / 2;
            }
            else if (SourceVector.X < 0 && SourceVector.Y < 0)
            {
                return Math.Atan(SourceVector.Y / SourceVector.X) + (2 * Math.PI) / 2;
            }
            else if (SourceVector.X >= 0 && SourceVector.Y < 0)
            {
                return Math.Atan(SourceVector.Y / SourceVector.X) + (2 * Math.PI);
            }
            else
            {
                return Math.Atan(SourceVector.Y / SourceVector.X);
            }
        }

        /// <summary>
        /// World-to-screen matrix, built in the same order as ApplyWorldTransforms; Matrix.Multiply
        /// prepends by default, like MultiplyTransform.
        /// </summary>
        private Matrix GetConversionMatrix()
        {
            Matrix ConversionMatrix = new Matrix();
            RectangleF OverallBounds = GetOverallBounds();

            ConversionMatrix.Multiply(GetViewTranslationMatrix());
            ConversionMatrix.Multiply(GetZoomFactorMatrix());
            ConversionMatrix.Multiply(GetCenteringMatrix());
            ConversionMatrix.Multiply(GetAutoFocusScaleMatrix(OverallBounds));
            ConversionMatrix.Multiply(GetAutoFocusTranslateMatrix(OverallBounds));
            ConversionMatrix.Multiply(GetMirroringMatrix());

            return ConversionMatrix;
        }

        /// <summary>
        /// Screen-to-world matrix: each inverse is prepended in reverse order, so a screen point
        /// undoes view centring first and the mirror last.
        /// </summary>
        private Matrix GetReverseConversionMatrix()
        {
            Matrix ConversionMatrix = new Matrix();
            RectangleF OverallBounds = GetOverallBounds();

            ConversionMatrix.Multiply(InvertMatrix(GetMirroringMatrix()));
            ConversionMatrix.Multiply(InvertMatrix(GetAutoFocusTranslateMatrix(OverallBounds)));
            ConversionMatrix.Multiply(InvertMatrix(GetAutoFocusScaleMatrix(OverallBounds)));
            ConversionMatrix.Multiply(InvertMatrix(GetCenteringMatrix()));
            ConversionMatrix.Multiply(InvertMatrix(GetZoomFactorMatrix()));
            ConversionMatrix.Multiply(InvertMatrix(GetViewTranslationMatrix()));

            return ConversionMatrix;
        }

        /// <summary>
        /// TransformPoints works on arrays, so the point is wrapped in a one-element array and read
        /// back.
        /// </summary>
        private PointF GetTransformedPoint(PointF SourcePoint, Matrix ConversionMatrix)
        {
            PointF[] PointArrayHolder = new PointF[] { SourcePoint };
            ConversionMatrix.TransformPoints(PointArrayHolder);
            return PointArrayHolder[0];
        }

        /// <summary>
        /// The integer overload gives whole-number results, so points converted here land on whole
        /// world units.
        /// </summary>
        private Point GetTransformedPoint(Point SourcePoint, Matrix ConversionMatrix)
        {
            Point[] PointArrayHolder = new Point[] { SourcePoint };
            ConversionMatrix.TransformPoints(PointArrayHolder);
            return PointArrayHolder[0];
        }

        #endregion

        #region Selection Methods

        /// <summary>
        /// Derives its flags from the current list counts; nothing is cached between calls.
        /// </summary>
        public SelectionDetails GetSelectionDetails()
        {
            SelectionDetails RetVal = new SelectionDetails();

            if (SelectedElements.Count > 1)
                RetVal.MultipleElementsSelected = true;
            else
                RetVal.MultipleElementsSelected = false;

            if (SelectedAtoms.Count > 0)
                RetVal.IsAtomSelected = true;

            if (SelectedElectrons.Count > 0)
                RetVal.IsElectronSelected = true;

            if (SelectedLables.Count > 0)
                RetVal.IsLabelSelected = true;

            // Example: two atoms and one label selected gives AtomsOnly false, because 2 differs
            // from 3, while IsAtomSelected and MultipleElementsSelected are true.
            RetVal.AtomsOnlySelected = SelectedAtoms.Count > 0 && SelectedAtoms.Count == SelectedElements.Count;
            RetVal.ElectronsOnlySelected = SelectedElectrons.Count > 0 && SelectedElectrons.Count == SelectedElements.Count;
            RetVal.LabelsOnlySelected = SelectedLables.Count > 0 && SelectedLables.Count == SelectedElements.Count;

            if (RetVal.IsAtomSelected)
            {
                RetVal.AllSelectedAtomNamesSame = true;

                if (SelectedAtoms.Count > 1)
                {
                    // Comparing each adjacent pair is enough, because string equality is
                    // transitive; the loop stops at the first mismatch.
                    for (int i = 1; i < SelectedAtoms.Count; i++)
                    {
                        if (SelectedAtoms[i-1].Name != SelectedAtoms[i].Name)
                        {
                            RetVal.AllSelectedAtomNamesSame = false;
                            break;
                        }
                    }
                }
            }

            return RetVal;
        }

        /// <summary>
        /// Replaces the whole selection, rebuilds the typed lists and raises SelectionChanged;
        /// elements whose Type is not Atom, Electron or Label stay only in the mixed list.
        /// </summary>
        public void SetSelectedElements(IEnumerable<APhysicalMoleculeElement> SourceElements)
        {
            SelectedElements.Clear();
            SelectedAtoms.Clear();
            SelectedElectrons.Clear();
            SelectedLables.Clear();

            foreach (APhysicalMoleculeElement SelectedElement in SourceElements)
            {
                SelectedElements.Add(SelectedElement);
            }

            foreach (APhysicalMoleculeElement SelectedElement in SelectedElements)
            {
                // Each cast relies on Type matching the element's runtime class; a mismatch throws
                // InvalidCastException.
                switch (SelectedElement.Type)
                {
                    case MoleculeTypes.Atom:
                        oSelectedAtoms.Add((AtomMoleculeElement)SelectedElement);
                        break;
                    case MoleculeTypes.Electron:
                        oSelectedElectrons.Add((ElectronMoleculeElement)SelectedElement);
                        break;
                    case MoleculeTypes.Label:
                        oSelectedLabels.Add((LabelElement)SelectedElement);
                        break;
                }
            }

            OnSelectionChanged();
        }

        /// <summary>
        /// Hit-tests a world point against every root atom tree, merges the hits into the selection
        /// and rebuilds the typed lists from the full result.
        /// </summary>
        private void UpdateSelectedElement(Point SourcePoint)
        {
            // With Ctrl held, earlier picks are kept and new hits are added.
            if (!bCtrlKeyDown)
            {
                oSelectedElements.Clear();
            }
            // The typed lists are always cleared and then refilled from the mixed list, so they
            // also cover elements kept by Ctrl.
            oSelectedAtoms.Clear();
            oSelectedElectrons.Clear();
            oSelectedLabels.Clear();

            foreach (AtomMoleculeElement DrawAtom in oAtoms)
            {
                foreach (APhysicalMoleculeElement HitElement in GetSelectedElement(SourcePoint, DrawAtom, bShiftKeyDown))
                {
                    // Checked to avoid duplicates when Ctrl is held or a point hits the same
                    // element through two bond paths.
                    if (!oSelectedElements.Contains(HitElement))
                        oSelectedElements.Add(HitElement);
                }
            }

            foreach (APhysicalMoleculeElement SelectedElement in oSelectedElements)
            {
                switch (SelectedElement.Type)
                {
                    case MoleculeTypes.Atom:
                        oSelectedAtoms.Add((AtomMoleculeElement)SelectedElement);
                        break;
                    case MoleculeTypes.Electron:
                        oSelectedElectrons.Add((ElectronMoleculeElement)SelectedElement);
                        break;
                    case MoleculeTypes.Label:
                        oSelectedLabels.Add((LabelElement)SelectedElement);
                        break;
                }
            }

            // The text box shows the last selected label's text, guarded so TextChanged does not
            // write it back, and the text is selected so typing replaces it.
            if (oSelectedLabels.Count > 0)
            {
                bSettingTextReader = true;
                tbxTextReader.Text = oSelectedLabels[oSelectedLabels.Count - 1].Text;
                bSettingTextReader = false;
                tbxTextReader.SelectAll();
            }

            OnSelectionChanged();
        }

        /// <summary>
        /// Returns the hits in one atom's tree, preferring electrons and their bonded elements over
        /// the atom itself.
        /// </summary>
        private List<APhysicalMoleculeElement> GetSelectedElement(PointF SourcePoint, AtomMoleculeElement SourceAtom, bool SelectChildren)
        {
            List<APhysicalMoleculeElement> RetVal = new List<APhysicalMoleculeElement>();

            foreach (ElectronMoleculeElement DrawElectron in SourceAtom.Electrons)
            {
                RetVal.AddRange(GetSelectedElement(SourcePoint, DrawElectron, SelectChildren));
            }

            // The atom counts only if nothing drawn over it was hit, which follows the drawing
            // order where electrons and their subtrees come later.
            if (RetVal.Count <= 0 && SourceAtom.IsPointInElement(SourcePoint))
            {
                RetVal.Add(SourceAtom);

                // With Shift, each electron is queried at its own location to gather its bonded
                // atoms and labels.
                if (SelectChildren)
                {
                    foreach (ElectronMoleculeElement DrawElectron in SourceAtom.Electrons)
                    {
                        RetVal.AddRange(GetSelectedElement(DrawElectron.GetLocation(), DrawElectron, SelectChildren));

                        // The electron itself is then removed, leaving the atom plus what lies
                        // beyond its electrons; Remove drops only the first match.
                        RetVal.Remove(DrawElectron);
                    }
                }
            }

            return RetVal;
        }

        /// <summary>
        /// A hit on the electron selects it and, with Shift, its bonded atom and label, each
        /// queried at its own location. A miss passes the same point on to the bonded atom and
        /// label.
        /// </summary>
        private List<APhysicalMoleculeElement> GetSelectedElement(PointF SourcePoint, ElectronMoleculeElement SourceElectron, bool SelectChildren)
        {
            List<APhysicalMoleculeElement> RetVal = new List<APhysicalMoleculeElement>();

            if (SourceElectron.IsPointInElement(SourcePoint))
            {
                RetVal.Add(SourceElectron);

                if (SelectChildren)
                {
                    if (SourceElectron.BondedAtom != null)
                    {
                        RetVal.AddRange(GetSelectedElement(SourceElectron.BondedAtom.GetLocation(), SourceElectron.BondedAtom, SelectChildren));
                    }

                    if (SourceElectron.BondedLabel != null)
                    {
                        RetVal.AddRange(GetSelectedElement(SourceElectron.BondedLabel.GetLocation(), SourceElectron.BondedLabel, SelectChildren));
                    }
                }
            }
            else
            {
                if (SourceElectron.BondedAtom != null)
                {
                    RetVal.AddRange(GetSelectedElement(SourcePoint, SourceElectron.BondedAtom, SelectChildren));
                }

                if (SourceElectron.BondedLabel != null)
                {
                    RetVal.AddRange(GetSelectedElement(SourcePoint, SourceElectron.BondedLabel, SelectChildren));
                }
            }

            return RetVal;
        }

        /// <summary>
        /// Labels have no children, so this is a plain point test.
        /// </summary>
        private List<APhysicalMoleculeElement> GetSelectedElement(PointF SourcePoint, LabelElement SourceLabel, bool SelectChildren)
        {
            List<APhysicalMoleculeElement> RetVal = new List<APhysicalMoleculeElement>();

            if (SourceLabel.IsPointInElement(SourcePoint))
            {
                RetVal.Add(SourceLabel);
            }

            return RetVal;
        }

        /// <summary>
        /// Adds every element with the given ID found in the root atoms and their bonded chains,
        /// without clearing the selection or raising SelectionChanged. It does not check whether
        /// the element is already selected.
        /// </summary>
        public void SelectElement(Guid TargetID)
        {
            foreach (AtomMoleculeElement DrawAtom in Atoms)
            {
                if (DrawAtom.ID == TargetID)
                {
                    SelectedElements.Add(DrawAtom);
                    SelectedAtoms.Add(DrawAtom);
                }

                SelectElement(TargetID, DrawAtom);
            }
        }

        /// <summary>
        /// Walks one atom's electrons, matching the electrons, their bonded labels and bonded
        /// atoms, then recursing into each bonded atom.
        /// </summary>
        public void SelectElement(Guid TargetID, AtomMoleculeElement SourceAtom)
        {
            foreach (ElectronMoleculeElement DrawElectron in SourceAtom.Electrons)
            {
                if (DrawElectron.ID == TargetID)
                {
                    SelectedElements.Add(DrawElectron);
                    SelectedElectrons.Add(DrawElectron);
                }

                if (DrawElectron.BondedLabel != null)
                {
                    if(DrawElectron.BondedLabel.ID == TargetID)
                    {
                        SelectedElements.Add(DrawElectron.BondedLabel);
                        SelectedLables.Add(DrawElectron.BondedLabel);
                    }
                }

                if (DrawElectron.BondedAtom != null)
                {
                    if (DrawElectron.BondedAtom.ID == TargetID)
                    {
                        SelectedElements.Add(DrawElectron.BondedAtom);
                        SelectedAtoms.Add(DrawElectron.BondedAtom);
                    }

                    SelectElement(TargetID, DrawElectron.BondedAtom);
                }

            }

        }

        /// <summary>
        /// Atoms and labels move by the world-space drag delta. Electrons instead take the angle
        /// from their parent atom to the cursor, so they stay on their orbit.
        /// </summary>
        private void UpdateSelectedElementsLocations(PointF MoveStart, PointF MoveEnd)
        {
            foreach (APhysicalMoleculeElement SelectedElement in oSelectedElements)
            {
                PointF OldLocation = SelectedElement.GetLocation();

                switch (SelectedElement.Type)
                {
                    case MoleculeTypes.Atom:
                        AtomMoleculeElement SelectedAtom = (AtomMoleculeElement)SelectedElement;
                        SelectedAtom.Location = new PointF(OldLocation.X + (MoveEnd.X - MoveStart.X), OldLocation.Y + (MoveEnd.Y - MoveStart.Y));
                     
                        break;
                    case MoleculeTypes.Electron:
                        ElectronMoleculeElement SelectedElectron = (ElectronMoleculeElement)SelectedElement;
                        // Example: parent at (0, 0) and cursor at (0, -5) gives an orbital
                        // position of 3π/2.
                        SelectedElectron.OrbitalPosition = (float)GetVectorArcTan(new PointF(MoveEnd.X - SelectedElectron.ParentAtom.Location.X, MoveEnd.Y  - SelectedElectron.ParentAtom.Location.Y));
                        
                        break;
                    case MoleculeTypes.Label:
                        LabelElement SelectedLabel = (LabelElement)SelectedElement;
                        SelectedLabel.Location = new PointF(OldLocation.X + (MoveEnd.X - MoveStart.X), OldLocation.Y + (MoveEnd.Y - MoveStart.Y));

                        break;
                }
            }

        }

        #endregion

        #region Value Entry Methods

        /// <summary>
        /// At most one entry control is visible for any value; DropDownOnly limits input to list
        /// entries, while DropDownFreeEntry also allows typing.
        /// </summary>
        private void UpdateValueEntryControls()
        {
            switch (ValueEntryMethod)
            {
                case ValueEntryMethods.None:
                    tbxTextReader.Visible = false;
                    cbxCurrent.Visible = false;
                    break;
                case ValueEntryMethods.FreeEntry:
                    tbxTextReader.Visible = true;
                    cbxCurrent.Visible = false;
                    break;
                case ValueEntryMethods.DropDownOnly:
                    tbxTextReader.Visible = false;
                    cbxCurrent.Visible = true;
                    cbxCurrent.DropDownStyle = ComboBoxStyle.DropDownList;
                    break;
                case ValueEntryMethods.DropDownFreeEntry:
                    tbxTextReader.Visible = false;
                    cbxCurrent.Visible = true;
                    cbxCurrent.DropDownStyle = ComboBoxStyle.DropDown;
                    break;
            }
        }

        #endregion

        #region Control Interaction Methods

        private RectangleF GetOverallBounds()
        {
            // Starts from the opposite extremes so the first atom sets all four sides. With no
            // atoms the drawing area itself is used, so the auto-fit leaves the view unscaled.
            float OverallLeft = float.MaxValue;
            float OverallRight = float.MinValue;
            float OverallTop = float.MinValue;
            float OverallBottom = float.MaxValue;

            // Keeps the smallest Left and Bottom and the largest Right and Top. Example: atoms
            // from x -10 to 30 and y 5 to 25 give FromLTRB(-10, 25, 30, 5), so Width is 40, Height
            // is -20 and Bottom is 5.
            foreach (AtomMoleculeElement DrawAtom in oAtoms)
            {
                RectangleF AtomBounds = DrawAtom.GetOverallBounds();

                if (AtomBounds.Left < OverallLeft)
                {
                    OverallLeft = AtomBounds.Left;
                }

                if (AtomBounds.Right > OverallRight)
                {
                    OverallRight = AtomBounds.Right;
                }

                if (AtomBounds.Bottom < OverallBottom)
                {
                    OverallBottom = AtomBounds.Bottom;
                }

                if (AtomBounds.Top > OverallTop)
                {
                    OverallTop = AtomBounds.Top;
                }
            }

            if (oAtoms.Count <= 0)
            {
                // Here Width equals WidthBounds and Height is -HeightBounds, so the fit scale is 1
                // and the fit translation is (0, 0).
                return RectangleF.FromLTRB(-WidthBounds / 2f, HeightBounds / 2f, WidthBounds / 2f, -HeightBounds / 2f);
            }

            // NOTE: The vertical float-bottom and float-top values are intentionally backwards from WYSIWYG since we are turning downward rendered drawings upward

            return RectangleF.FromLTRB(OverallLeft, OverallTop, OverallRight, OverallBottom);
        }

        /// <summary>
        /// Each wheel notch of 120 changes the zoom by 0.12, and the zoom is kept at least 0.001.
        /// Example: 0.05 with a delta of -120 gives -0.07, which is raised to 0.001; the next +120
        /// gives 0.121.
        /// </summary>
        private void UpdateZoomFactor(int SourceDelta)
        {
            if (ZoomFactor > 0)
            {
                ZoomFactor += (SourceDelta * .001f);
            }

            if (ZoomFactor <= 0)
            {
                ZoomFactor = .001f;
            }
        }

        /// <summary>
        /// Adds the pixel movement since the last pan event to the stored offset.
        /// </summary>
        private void UpdateCenterVectorFromPan(PointF PanStartLocation, PointF PanEndLocation)
        {
            oCenteringVector.X += (PanEndLocation.X - PanStartLocation.X);
            oCenteringVector.Y += (PanEndLocation.Y - PanStartLocation.Y);
        }

        protected virtual void OnSelectionChanged()
        {
            // Raised with the selection already rebuilt, so handlers see the new lists.
            if (SelectionChanged != null)
                SelectionChanged(this, new EventArgs());
        }

        #endregion

        #region Control Events

        private void MoleculeRenderControl_Paint(object sender, PaintEventArgs e)
        {
            Draw(e.Graphics);
        }

        private void pnlDrawArea_Paint(object sender, PaintEventArgs e)
        {
            
        }


        /// <summary>
        /// Refresh paints synchronously every 10 ms, which is how zoom, pan, drag and text changes
        /// become visible.
        /// </summary>
        private void tmrRedraw_Tick(object sender, EventArgs e)
        {
            this.Refresh();
        }


        #endregion

        #region Mouse Event Controls

        /// <summary>
        /// A left drag moves the selection in world space; a middle drag pans in screen pixels.
        /// </summary>
        private void MoleculeRenderControl_MouseMove(object sender, MouseEventArgs e)
        {
            switch (e.Button)
            {
                case MouseButtons.Left:
                    // Converted with the current transform, which itself depends on the atoms'
                    // bounds, so dragging atoms can shift the auto-fit between moves.
                    Point MoveEnd = GetTransformedPoint(e.Location, GetReverseConversionMatrix());
                    UpdateSelectedElementsLocations(oLastLocationMovePoint, MoveEnd);
                    oLastLocationMovePoint = MoveEnd;
                    break;
                case MouseButtons.Middle:
                    UpdateCenterVectorFromPan(oPanStart, e.Location);
                    oPanStart = e.Location;
                    break;     
            }
        }

        /// <summary>
        /// Left and right clicks both select, so the context menu opens with the clicked element
        /// selected; the drag anchor is set to the same world point.
        /// </summary>
        private void MoleculeRenderControl_MouseDown(object sender, MouseEventArgs e)
        {
            switch (e.Button)
            {
                case MouseButtons.Left:
                case MouseButtons.Right:
                    UpdateSelectedElement(GetTransformedPoint(e.Location, GetReverseConversionMatrix()));
                    oLastLocationMovePoint = GetTransformedPoint(e.Location, GetReverseConversionMatrix());
                    break;
                case MouseButtons.Middle:
                    oPanStart = e.Location;
                    break;
            }

            // Focus is refused by hidden controls, so whichever entry control is visible ends up
            // focused; with the drop-down shown, its focus wins. Keys and the wheel then arrive
            // through that control's handlers.
            tbxTextReader.Focus();
            cbxCurrent.Focus();
        }

        private void MoleculeRenderControl_MouseWheel(object sender, MouseEventArgs e)
        {
            // Zero-delta events are ignored so they do not touch the zoom.
            if (e.Delta != 0)
            {
                UpdateZoomFactor(e.Delta);
            }
        }

        private void tbxTextReader_MouseWheel(object sender, MouseEventArgs e)
        {
            if (e.Delta != 0)
            {
                UpdateZoomFactor(e.Delta);
            }
        }

        private void cbxCurrent_MouseWheel(object sender, MouseEventArgs e)
        {
            if (e.Delta != 0)
            {
                UpdateZoomFactor(e.Delta);
            }
        }

        #endregion

        #region Key Event Controls

        private void MoleculeRenderControl_KeyDown(object sender, KeyEventArgs e)
        {
            // The modifier flags come from each key event rather than being toggled, so they stay
            // correct when the key is released.
            bCtrlKeyDown = e.Control;
            bShiftKeyDown = e.Shift;
        }

        private void MoleculeRenderControl_KeyUp(object sender, KeyEventArgs e)
        {
            bCtrlKeyDown = e.Control;
            bShiftKeyDown = e.Shift;
        }

        private void MoleculeRenderControl_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            MouseButtons EventButton = e.Button;
        }

        #endregion

        #region Text Entry Controls

        private void tbxTextReader_TextChanged(object sender, EventArgs e)
        {
            // Only typing by the user is copied: Focused excludes changes made by other code, and
            // the flag excludes loading the text in UpdateSelectedElement.
            if (tbxTextReader.Focused && !bSettingTextReader)
            {
                foreach (LabelElement SelectedLabel in oSelectedLabels)
                {
                    SelectedLabel.Text = tbxTextReader.Text;
                }
            }
        }

        private void tbxTextReader_KeyDown(object sender, KeyEventArgs e)
        {
            // Same modifier tracking as the control's own key handlers, because focus usually sits
            // here after a click.
            bCtrlKeyDown = e.Control;
            bShiftKeyDown = e.Shift;
        }

        private void tbxTextReader_KeyUp(object sender, KeyEventArgs e)
        {
            bCtrlKeyDown = e.Control;
            bShiftKeyDown = e.Shift;
        }

        #endregion

        #region Dropdown Controls

        private void cbxCurrent_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Focused limits writes to user picks, so index changes from binding or list edits do
            // not overwrite labels.
            if (cbxCurrent.Focused)
            {
                foreach (LabelElement SelectedLabel in oSelectedLabels)
                {
                    SelectedLabel.Value = cbxCurrent.SelectedValue;

                    if (cbxCurrent.SelectedItem != null)
                    {
                        // SelectedItem is the bound KeyValuePair, so its Value is the display text
                        // that goes into the label.
                        SelectedLabel.Text = ((KeyValuePair<object, string>)cbxCurrent.SelectedItem).Value;
                    }
                }
            }
        }

        private void cbxCurrent_KeyDown(object sender, KeyEventArgs e)
        {
            bCtrlKeyDown = e.Control;
            bShiftKeyDown = e.Shift;
        }

        private void cbxCurrent_KeyUp(object sender, KeyEventArgs e)
        {
            bCtrlKeyDown = e.Control;
            bShiftKeyDown = e.Shift;
        }

        #endregion

        #region Menu Controls

        private void cmsRenderMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Cleared first so items from the last opening are not repeated.
            miOptions.DropDownItems.Clear();

            if (MenuOptions.Count > 0)
            {
                miOptions.Visible = true;
            }
            else
            {
                miOptions.Visible = false;
            }

            // Added from last to first, so the newest entry in MenuOptions is shown at the top.
            for (int i = MenuOptions.Count - 1; i >= 0; i--)
            {
                miOptions.DropDownItems.Add(MenuOptions[i]);
            }
            
        }

        private void cmsRenderMenu_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {

        }

        #endregion

        #region Dropdown Controls
        private void miOptions_DropDownItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {

        }

        #endregion

        private void MoleculeRenderControl_Load(object sender, EventArgs e)
        {
            // Selects the first atom by default only when nothing is selected yet and there is at
            // least one atom, then raises SelectionChanged.
            if (SelectedElements.Count <= 0 && Atoms.Count > 0)
            {
                SelectedAtoms.Add(Atoms[0]);
                SelectedElements.Add(Atoms[0]);

                OnSelectionChanged();
            }
        }
    }
}
