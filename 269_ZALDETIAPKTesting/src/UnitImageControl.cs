/*
 * Shows a unit drawing. PrimeConverter turns drawing XML into prime containers and hands them to
 * the RenderControl, while a read-only rich text box shows the same XML. Initialize decides
 * whether that XML pane stays. LoadData accepts either compressed drawing bytes or a PKTest. When
 * there is nothing left to draw, a generated frame reading "No Drawing Found" can be rendered in
 * its place. bHaveDrawing records that something has been rendered, and Clear and the empty byte
 * load only redraw that placeholder when it is set.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Collections;
using System.ComponentModel;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;

namespace ZALDETIA.PKTesting {
/// <summary>
/// Contains a Unit diagram image
/// </summary>
public class UnitImageControl : System.Windows.Forms.UserControl
{
    #region Private Variables

    private PKTest oPKTest = null;

    /// <summary>
    /// Once set to true it stays true. Clear and the empty branches of LoadData read it to decide
    /// whether the canvas must be overwritten with the placeholder.
    /// </summary>
    private bool bHaveDrawing = false;
    private System.Windows.Forms.Panel panel1;
    private System.Windows.Forms.Panel panel2;
    private System.Windows.Forms.GroupBox groupBox1;
    private System.Windows.Forms.Splitter splitter1;
    private System.Windows.Forms.GroupBox groupBox2;
    private System.Windows.Forms.RichTextBox textBoxPrimesXML;
    private DorroTo.RenderControl.RenderControl renderControl1;
    /// <summary> 
    /// Required designer variable.
    /// </summary>
    private System.ComponentModel.Container components = null;

    #endregion

    public UnitImageControl()
    {
        // This call is required by the Windows.Forms Designer.
        InitializeComponent();

        this.textBoxPrimesXML.ReadOnly = true;
    }

    /// <summary>
    /// The render control is disposed explicitly before the designer container, and both happen
    /// only on an explicit Dispose, not from the finalizer.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
        if(disposing)
        {
            ((System.Windows.Forms.Control)this.renderControl1).Dispose();

            if (components != null) 
            {
                components.Dispose();
            }
        }
        base.Dispose( disposing );
    }
		
    #region Public Methods

    /// <summary>
    /// Initialize the drawing control
    /// </summary>
    public void Initialize(bool ShowPrimesXML) {

        // Without the XML pane, groupBox2 and the splitter are removed. Dock is cleared while Left
        // and Width are set and then restored to Fill, so the drawing group box takes the whole
        // control.
        if (!ShowPrimesXML)
        {
            // remove control for showing unit drawing xml
            this.Controls.Remove(groupBox2);
            this.Controls.Remove(splitter1);

            // re-dock drawing area to fill the control
            groupBox1.Dock = System.Windows.Forms.DockStyle.None;
            groupBox1.Left = this .Left;
            groupBox1.Width = this.Width;
            groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
        }

    }

    public bool EditData() {
        return true;
    }

    public void SaveData() {
    }

    /// <summary>
    /// Always empties the XML text. The canvas is replaced by the placeholder only when a drawing
    /// was shown before; otherwise it is left as it is.
    /// </summary>
    public void Clear() {
        if (bHaveDrawing) {
            // Convert xml to primes for RenderControl
            PrimeConverter oConverter = new PrimeConverter();
            ArrayList primeContainers = oConverter.ConvertStreamToPrimes(GetSpecialDrawing());

            // get drawing for RenderControl
            renderControl1.PrimeContainers = primeContainers;
            renderControl1.Redraw();
        }

        textBoxPrimesXML.Text = "";
    }

    public void LoadData(byte[] ImageData) {
        // Null or zero-length data goes to the else branch, which shows the placeholder only if a
        // drawing was shown earlier.
        if (ImageData != null && ImageData.Length > 0) {
            // The bytes are compressed. The unzipped bytes are decoded as UTF-8 for the text pane
            // and are also fed unchanged to the converter through a MemoryStream.
            byte[] unzippeddata = Zip.UnZipDataByte(ImageData);

            string sDrawing = Encoding.UTF8.GetString(unzippeddata);
            textBoxPrimesXML.Text = sDrawing;

            ArrayList primeContainers = new ArrayList();
            // If the decoded text is empty, the empty list is handed to the renderer, so the
            // canvas is redrawn with nothing on it, yet bHaveDrawing still becomes true.
            if (sDrawing != null && sDrawing.Length > 0) {
                using (MemoryStream newStream = new MemoryStream(unzippeddata)) {
                    // Convert xml to primes for RenderControl
                    PrimeConverter oConverter = new PrimeConverter();
                    primeContainers = oConverter.ConvertStreamToPrimes(newStream);
                }

            }
            // get drawing for RenderControl
            renderControl1.PrimeContainers = primeContainers;
            renderControl1.Redraw();
            bHaveDrawing = true;

        } else {
            // just clear out the data, instead of checking for this
            // logic and clearing out data below
            if (bHaveDrawing) {
                // clear data
                textBoxPrimesXML.Text = "";
                bHaveDrawing = true;

                // set empty canvas image

                // Convert xml to primes for RenderControl
                PrimeConverter oConverter = new PrimeConverter();
                ArrayList primeContainers = oConverter.ConvertStreamToPrimes(GetSpecialDrawing());

                // get drawing for RenderControl
                renderControl1.PrimeContainers = primeContainers;
                renderControl1.Redraw();
            }
        }
    }

    /// <summary>
    /// Test must not be null, since it is dereferenced at once. The converter gets Test.Drawing
    /// re-encoded as UTF-8, but only when DrawingNative has content; otherwise the placeholder is
    /// converted, so a test without a drawing shows "No Drawing Found" straight away.
    /// </summary>
    public void LoadData(PKTest Test) {
        oPKTest = Test;

        this.textBoxPrimesXML.Text = Test.Drawing;

        ArrayList primeContainers = new ArrayList();
        if (Test.DrawingNative != null && Test.DrawingNative.Length > 0) { 
            // Convert xml to primes for RenderControl
            PrimeConverter oConverter = new PrimeConverter();
            primeContainers = oConverter.ConvertStreamToPrimes(new MemoryStream(Encoding.UTF8.GetBytes(Test.Drawing)));
        }
        else {
            // set empty canvas image

            // Convert xml to primes for RenderControl
            PrimeConverter oConverter = new PrimeConverter();
            primeContainers = oConverter.ConvertStreamToPrimes(GetSpecialDrawing());
        }

        // get drawing for RenderControl
        if (primeContainers.Count > 0) {
            bHaveDrawing = true;

            renderControl1.PrimeContainers = primeContainers;
            renderControl1.Redraw();

        } else {
            if (bHaveDrawing) {
                // clear data
                textBoxPrimesXML.Text = "";
                bHaveDrawing = true;

                // set empty canvas image

                // Convert xml to primes for RenderControl
                PrimeConverter oConverter = new PrimeConverter();
                ArrayList newprimeContainers = oConverter.ConvertStreamToPrimes(GetSpecialDrawing());

                // get drawing for RenderControl
                renderControl1.PrimeContainers = newprimeContainers;
                renderControl1.Redraw();
            }
        }
    }

    #endregion

    #region Component Designer generated code
    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UnitImageControl));
      this.panel1 = new System.Windows.Forms.Panel();
      this.panel2 = new System.Windows.Forms.Panel();
      this.groupBox1 = new System.Windows.Forms.GroupBox();
      this.renderControl1 = new DorroTo.RenderControl.RenderControl();
      this.splitter1 = new System.Windows.Forms.Splitter();
      this.groupBox2 = new System.Windows.Forms.GroupBox();
      this.textBoxPrimesXML = new System.Windows.Forms.RichTextBox();
      this.groupBox1.SuspendLayout();
      this.groupBox2.SuspendLayout();
      this.SuspendLayout();
      // 
      // panel1
      // 
      resources.ApplyResources(this.panel1, "panel1");
      this.panel1.Name = "panel1";
      // 
      // panel2
      // 
      resources.ApplyResources(this.panel2, "panel2");
      this.panel2.Name = "panel2";
      // 
      // groupBox1
      // 
      this.groupBox1.Controls.Add(this.renderControl1);
      resources.ApplyResources(this.groupBox1, "groupBox1");
      this.groupBox1.Name = "groupBox1";
      this.groupBox1.TabStop = false;
      // 
      // renderControl1
      // 
      this.renderControl1.AllowRotation = true;
      this.renderControl1.BackColor = System.Drawing.Color.Black;
      this.renderControl1.BlackOnWhite = false;
      this.renderControl1.CloseTolerance = 0.1F;
      this.renderControl1.CopyPrimeContainers = true;
      this.renderControl1.DisableHotSelect = false;
      resources.ApplyResources(this.renderControl1, "renderControl1");
      this.renderControl1.DragDropTempFileName = "";
      this.renderControl1.EnableDragDrop = true;
      this.renderControl1.ExportDimensionLine = true;
      this.renderControl1.ExportDXFLayerInfo = false;
      this.renderControl1.ExportPolylineAsLineArcs = false;
      this.renderControl1.FallbackBackgroundColor = System.Drawing.Color.Black;
      this.renderControl1.HideDimensions = false;
      this.renderControl1.HideTextPrimes = false;
      this.renderControl1.HotColor = System.Drawing.Color.Red;
      this.renderControl1.HotLayerSelectable = false;
      this.renderControl1.LineColorInsteadOfWhite = System.Drawing.Color.White;
      this.renderControl1.MultiSelect = false;
      this.renderControl1.Name = "renderControl1";
      this.renderControl1.NotHotOpacity = ((byte)(255));
      this.renderControl1.OffsetX = 0D;
      this.renderControl1.OffsetY = 0D;
      this.renderControl1.PCasLayer = false;
      this.renderControl1.PrimeContainers = null;
      this.renderControl1.RemoveLeadingSpace = false;
      this.renderControl1.SelectedImageID = new System.Guid("00000000-0000-0000-0000-000000000000");
      this.renderControl1.ShowCursorPosition = false;
      this.renderControl1.SkipDuplicateCustomBackgroundSettings = false;
      this.renderControl1.UseVectorDrawLib = false;
      this.renderControl1.WindowFillInnerColor = System.Drawing.Color.White;
      this.renderControl1.WindowFillOption = DorroTo.RenderControl.Primes.WindowFillOptions.None;
      this.renderControl1.WindowFillOuterColor = System.Drawing.Color.Blue;
      this.renderControl1.WindowFillWithHotColor = true;
      this.renderControl1.WireOnly = false;
      this.renderControl1.ZeroStartPoint = true;
      this.renderControl1.Zoom = 1D;
      // 
      // splitter1
      // 
      resources.ApplyResources(this.splitter1, "splitter1");
      this.splitter1.Name = "splitter1";
      this.splitter1.TabStop = false;
      // 
      // groupBox2
      // 
      this.groupBox2.Controls.Add(this.textBoxPrimesXML);
      resources.ApplyResources(this.groupBox2, "groupBox2");
      this.groupBox2.Name = "groupBox2";
      this.groupBox2.TabStop = false;
      // 
      // textBoxPrimesXML
      // 
      resources.ApplyResources(this.textBoxPrimesXML, "textBoxPrimesXML");
      this.textBoxPrimesXML.Name = "textBoxPrimesXML";
      // 
      // UnitImageControl
      // 
      resources.ApplyResources(this, "$this");
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.Controls.Add(this.groupBox2);
      this.Controls.Add(this.splitter1);
      this.Controls.Add(this.groupBox1);
      this.Controls.Add(this.panel2);
      this.Controls.Add(this.panel1);
      this.Name = "UnitImageControl";
      this.groupBox1.ResumeLayout(false);
      this.groupBox2.ResumeLayout(false);
      this.ResumeLayout(false);

    }
    #endregion

    #region Private Methods

    /// <summary>
    /// Builds a placeholder drawing showing that no drawing was found
    /// </summary>
    /// <returns>the placeholder drawing as a stream</returns>
    private Stream GetSpecialDrawing() {
        // Create Stream of XML data
        ArrayList prime = new ArrayList();

        PrimeContainer primeContainer1 = new PrimeContainer();
        LayerContainer layerContainer1 = new LayerContainer("Special");
        DrawRegion spaceRegion1 = new DrawRegion(PrimeFill.None);

        // Four lines close a 48 by 48 square from (0,0) to (48,48), which frames the placeholder.
        spaceRegion1.AddLine(0, 0, 0, 48);  // left
        spaceRegion1.AddLine(0, 48, 48, 48); // top
        spaceRegion1.AddLine(48, 48, 48, 0);  // right
        spaceRegion1.AddLine(48, 0, 0, 0); // bottom

        // The label is drawn inside the frame in black, anchored centre left.
        spaceRegion1.AddText(10, System.Drawing.Color.Black, "No Drawing Found", "Microsoft Sans Serif", 0, 0, DrawRegion.RegionTextLocation.CenterLeft, true);

        layerContainer1.AddPrime(spaceRegion1);
        primeContainer1.AddLayer(layerContainer1);
        prime.Add(primeContainer1);

        // convert data to xml
        PrimeConverter oConverter = new PrimeConverter();
        // The placeholder is returned as a stream so it goes through the same
        // ConvertStreamToPrimes path as real drawings.
        return oConverter.ConvertPrimeToStream(prime);
    }
    #endregion
}
}
