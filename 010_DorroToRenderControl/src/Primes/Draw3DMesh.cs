using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Collections;
using System.Windows.Media.Media3D;
using System.Threading;
using System.Xml;
using System.Drawing.Drawing2D;
using System.IO;

using SDD = SharpDX.Direct3D11;

namespace DorroTo.RenderControl.Primes
{
    /// <summary>
    /// A Draw3DMesh represents a mesh in 3D space that can be rendered with RenderControl's Direct3D renderer.
    /// </summary>
    public class Draw3DMesh : ADrawItems
    {
        #region Fields (5)

        /// <summary>
        /// The field of view of the display, in the horizontal direction, in degrees.
        /// </summary>
        /// <remarks>When the Draw3DMesh is rendered on the screen, it is taking up as much of the screen as possible. Usually
        /// this is done through directly manipulating the camera, but because we also need to support Device Independent rendering,
        /// we want a system that isn't tied to the device itself. Therefore, we keep re-using the mesh model, only moving it back and forth
        /// to make it more visible, but the model itself is not rescaled. Changes to render parameters will change how many pixels we have
        /// to work with in the camera view, which automatically scales the drawing within that frame. Therefore, according to these two
        /// considerations, the final picture maximizes the size of the drawing while letting device independent rendering function well.
        /// </remarks>
        public const double HORIZONTAL_FIELD_OF_VIEW = 45;
        /// <summary>
        /// Binary layout version. The reader accepts only this exact value, so any change to the
        /// field order in GetBinarySerialization needs a new number.
        /// </summary>
        private const short m_iBinarySerializeVersion = 2;

        // used for cloning, so we don't throw a NotSupportedException in some cases while setting with the public properties. It is not a problem because Draw3DMeshes have no 2D rendering!
        internal static bool IgnoreSet2DProperties = false;

        private string m_sBrushImageFilename;
        private string m_sImageRelativePath; // the relative image path of the model and its associated texture
        private static string m_sImageRootDir;

        #endregion Fields

        #region Properties (10)

        /// <summary>
        /// Gets or sets the positions of vertex coordinates within the model. The order of this coordinate list must match the order of <see cref="Normals"/>
        /// and <see cref="TextureCoordinates"/>
        /// </summary>
        public List<Point3D> Positions { get; set; }

        /// <summary>
        /// Gets or sets the unit normals of the vertices within the model. The order of this coordinate list must match the order of <see cref="Positions"/>
        /// and <see cref="TextureCoordinates"/>
        /// </summary>
        public List<Vector3D> Normals { get; set; }

        /// <summary>
        /// Gets or sets the triangle indices for vertices (i.e. each vertex is described by a position, normal, and texture coordinates). Every three
        /// items results in a new triangle, for example index 0, 3, 4, 5, 9, 10, 11 would result in the triangle set (0, 3, 4), (5, 9, 10), (11, ...
        /// </summary>
        public List<int> TriangleIndices { get; set; }

        /// <summary>
        /// Gets or sets the texture coordinates of the items. The order of this coordinate list must match the order of <see cref="Normals"/>
        /// and <see cref="Positions"/>
        /// </summary>
        public List<System.Windows.Point> TextureCoordinates { get; set; }

        /// <summary>
        /// Gets the root directory that images are stored in.
        /// </summary>
        public string ImageRootDir
        {
            get { return m_sImageRootDir; }
        }

        /// <summary>
        /// Gets or sets the filename for a brush image (if specified). This should only include the file name, without the relative path. The image
        /// will not be rendered if this property is omitted or set to null.
        /// </summary>
        public string BrushImageFilename
        {
            get { return m_sBrushImageFilename; }
            set { m_sBrushImageFilename = value; }
        }

        /// <summary>
        /// Gets or sets the relative path within the ImageRootDirectory that this 3D model and its associated image are stored in.
        /// </summary>
        public string ImageRelativePath
        {
            get { return m_sImageRelativePath; }
            set { m_sImageRelativePath = value; }
        }

        /// <summary>
        /// Gets or sets the color to use as the texture color. Only one of TextureColor or BrushImageFilename will be used for texturing. If
        /// both are set, the image will override the color.
        /// </summary>
        public Color? TextureColor { get; set; }

        /// <summary>
        /// Constructor loads the upload Image directory from the App Settings
        /// </summary>
        public Draw3DMesh()
        {
            // The root directory is static and shared by all instances. Each construction
            // recomputes it, passing the current value in.
            m_sImageRootDir = ImagePrimeHelper.GetRootDir(DrawRegion.RegionImage.ImageOverRidePath, Draw3DMesh.m_sImageRootDir);
        }

        /// <summary>
        /// If true the model will not be rendered on the screen, although it will still render in exports (i.e. CVGViewer, LayoutManager, etc.). This is because
        /// it is used as a 3D model for the "unified" view in the LayoutManager (where a user can control what to view within a model).
        /// </summary>
        public bool Hidden { get; set; }

        /// <summary>
        /// Gets the PrimeType of this Prime.
        /// </summary>
        public override PrimeTypes PrimeType => PrimeTypes.Draw3DMesh;

        /// <summary>
        /// Gets or sets the X1 coordinate within the prime, relative to the virtual canvas.
        /// </summary>
        public override float X1
        {
            get
            {
                return float.NaN;
            }
            set
            {
                // The static flag lets callers such as cloning assign the 2D coordinates without
                // an exception; the values are discarded either way.
                if (!IgnoreSet2DProperties)
                    throw new NotSupportedException("Draw3DMesh does not support setting X1");
            }
        }

        /// <summary>
        /// Gets or sets the Y1 coordinate within the prime, relative to the virtual canvas.
        /// </summary>
        public override float Y1
        {
            get
            {
                return float.NaN;
            }
            set
            {
                if (!IgnoreSet2DProperties)
                    throw new NotSupportedException("Draw3DMesh does not support setting Y1");
            }
        }

        /// <summary>
        /// Gets or sets the X2 coordinate within the prime, relative to the virtual canvas.
        /// </summary>
        public override float X2
        {
            get
            {
                return float.NaN;
            }
            set
            {
                if (!IgnoreSet2DProperties)
                    throw new NotSupportedException("Draw3DMesh does not support setting X2");
            }
        }

        /// <summary>
        /// Gets or sets the Y2 coordinate within the prime, relative to the virtual canvas.
        /// </summary>
        public override float Y2
        {
            get
            {
                return float.NaN;
            }
            set
            {
                if (!IgnoreSet2DProperties)
                    throw new NotSupportedException("Draw3DMesh does not support setting Y2");
            }
        }

        #endregion Properties

        #region Methods (12)

        /// <summary>
        /// Copies this Prime and all fields from this Prime to the new Prime.
        /// </summary>
        /// <returns>The cloned Prime</returns>
        public override object Clone()
        {
            // The lists are copied into new List instances. Point3D, Vector3D and Point are value
            // types, so editing the clone's elements leaves the original unchanged.
            Draw3DMesh p2 = new Draw3DMesh();

            //clone Draw3DMesh contents
            if (Positions != null)
                p2.Positions = new List<Point3D>(Positions);
            if (Normals != null)
                p2.Normals = new List<Vector3D>(Normals);
            if (TriangleIndices != null)
                p2.TriangleIndices = new List<int>(TriangleIndices);
            if (TextureCoordinates != null)
                p2.TextureCoordinates = new List<System.Windows.Point>(TextureCoordinates);
            if (BrushImageFilename != null)
                p2.BrushImageFilename = BrushImageFilename;
            if (ImageRelativePath != null)
                p2.ImageRelativePath = ImageRelativePath;
            if (TextureColor.HasValue == true)
                p2.TextureColor = TextureColor;
            p2.Hidden = Hidden;

            //clone base stuff
            base.FillClone(p2);
            return p2;
        }

        /// <summary>
        /// Calculates the encompassing rectangle that this Prime takes up in virtual space.
        /// </summary>
        /// <returns>The encompassing rectangle for the prime.</returns>
        public override System.Drawing.RectangleF GetThisPrimeRect()
        {
            // No positions gives an empty rectangle at the origin. Z is ignored; only the XY
            // extent is returned.
            if (this.Positions == null || this.Positions.Count == 0)
                return new RectangleF(0, 0, 0, 0);

            double minX = double.MaxValue;
            double minY = double.MaxValue;
            double maxX = double.MinValue;
            double maxY = double.MinValue;

            foreach (System.Windows.Media.Media3D.Point3D p in this.Positions)
            {
                if (p.X < minX)
                    minX = p.X;
                if (p.Y < minY)
                    minY = p.Y;
                if (p.X > maxX)
                    maxX = p.X;
                if (p.Y > maxY)
                    maxY = p.Y;
            }

            return new RectangleF((float)minX, (float)minY, (float)(maxX - minX), (float)(maxY - minY));
        }

        /// <summary>
        /// This Prime serializes itself into DXF commands with Autocad/Autodesk DXF output when instructed to.
        /// </summary>
        /// <param name="sb">The StringBuilder to append the DXF contents to</param>
        /// <param name="LayerName">The name of the layer to write to</param>
        public override void DrawThisPrimeDXF(ref System.Text.StringBuilder sb, string LayerName)
        {
            //add nothing since 3D meshes are not written to DXF output.
        }

        /// <summary>
        /// This Prime knows how to draw itself in its GDI graphics representation when instructed to.
        /// </summary>
        /// <param name="graph">The GDI Graph to append to</param>
        /// <param name="oRP">The RenderParams to use while drawing.</param>
        /// <param name="fHot">Set to TRUE if this is a HOT STATUS prime ("highlighted", "mouse over", "sub-objects of MetaArc or MetaArea", etc).</param>
        /// <returns>True if a full draw occurred, False if a Draw Promotion Occurred. If this item never promotes, it should always return True.</returns>
        public override bool DrawThisPrimeGraphics(System.Drawing.Graphics graph, RenderParams oRP, bool fHot)
        {
            // Nothing is drawn through GDI here; 3D meshes are drawn through
            // Draw3DPrimesOnGraphics.
            return true; //always fully draw, since this item cannot be seen at this time.
        }

        public string GetFullBrushImagePath()
        {
            return ImagePrimeHelper.CombineImagePath(ImageRootDir, ImageRelativePath, BrushImageFilename);
        }

        /// <summary>
        /// Reads serialization data and populates Prime as required to duplicate the original Prime this serialization data was generated from.
        /// </summary>
        /// <param name="reader">The reader to pull data from</param>
        /// <param name="CalledFromParent">True if being called from a parent Prime's binary serialization reader, false otherwise.</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Reads must follow exactly the order GetBinarySerialization writes: version, base
            // data, flags, then the optional lists and strings, then Hidden.
            Int16 iVersion = reader.ReadOptimizedInt16();
            //check the expected version
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            ReadBaseSerialization(reader);

            // Most flags mark a null value, but the colour flag marks a present value, so zero
            // flags means every list and string is present and there is no colour.
            Draw3DMeshSerializationFlags flags = (Draw3DMeshSerializationFlags)reader.ReadOptimizedInt16();
            bool positionsIsNull = flags.HasFlag(Draw3DMeshSerializationFlags.PositionsIsNull);
            bool normalsIsNull = flags.HasFlag(Draw3DMeshSerializationFlags.NormalsIsNull);
            bool trianglesIsNull = flags.HasFlag(Draw3DMeshSerializationFlags.TriangleIndiciesIsNull);
            bool textureCoordinatesIsNull = flags.HasFlag(Draw3DMeshSerializationFlags.TextureCoordinatesIsNull);
            bool brushImageFilenameIsNull = flags.HasFlag(Draw3DMeshSerializationFlags.BrushImageFilenameIsNull);
            bool imageRelativePathPathIsNull = flags.HasFlag(Draw3DMeshSerializationFlags.ImageRelativePathIsNull);
            bool textureColorIsNotNull = flags.HasFlag(Draw3DMeshSerializationFlags.TextureColorIsNotNull);

            if (!positionsIsNull)
            {
                int positionsLength = reader.ReadOptimizedInt32();
                Positions = new List<Point3D>(positionsLength);
                for (int i = 0; i < positionsLength; i++)
                {
                    Positions.Add(new Point3D(reader.ReadDouble(), reader.ReadDouble(), reader.ReadDouble()));
                }
            }

            if (!normalsIsNull)
            {
                int normalsLength = reader.ReadOptimizedInt32();
                Normals = new List<Vector3D>(normalsLength);
                for (int i = 0; i < normalsLength; i++)
                {
                    Normals.Add(new Vector3D(reader.ReadDouble(), reader.ReadDouble(), reader.ReadDouble()));
                }
            }

            if (!trianglesIsNull)
            {
                int triangleIndiciesLength = reader.ReadOptimizedInt32();
                TriangleIndices = new List<int>(triangleIndiciesLength);
                for (int i = 0; i < triangleIndiciesLength; i++)
                {
                    TriangleIndices.Add(reader.ReadOptimizedInt32());
                }
            }

            if (!textureCoordinatesIsNull)
            {
                int textureCoordinatesLength = reader.ReadOptimizedInt32();
                TextureCoordinates = new List<System.Windows.Point>(textureCoordinatesLength);
                for (int i = 0; i < textureCoordinatesLength; i++)
                {
                    TextureCoordinates.Add(new System.Windows.Point(reader.ReadDouble(), reader.ReadDouble()));
                }
            }

            if (!brushImageFilenameIsNull)
            {
                BrushImageFilename = reader.ReadString();
            }

            if (!imageRelativePathPathIsNull)
            {
                ImageRelativePath = reader.ReadString();
            }

            if (textureColorIsNotNull)
                TextureColor = MyUtility.LoadColorSerialization(reader, iVersion, TextureColor ?? System.Drawing.Color.Empty);

            // Hidden is always written, so it is read unconditionally and last.
            Hidden = reader.ReadBoolean();
        }
        #endregion

        #region Prime Helpers

        private class DoRender3DParams
        {
            public List<Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>> Primes;
            public int TotalCanvasWidth;
            public int TotalCanvasHeight;
            public Graphics Graphics;
            public RectangleF RegionBounds;
            public GraphicsPath GP;
            public Exception Error;
        }

        /// <summary>
        /// Internal helper method to render 3D prime items.
        /// </summary>
        /// <param name="graphics"></param>
        /// <param name="primes"></param>
        /// <param name="renderParams"></param>
        internal static void Draw3DPrimesOnGraphics(Graphics graphics, List<Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>> primes, //(IDrawItems prime, bool fHot, PrimeContainer cont, LayerContainer layer)
                                                    RenderParams renderParams)
        {
            // True when the caller already supplied a cache. In that case the cache is left for
            // the caller; otherwise one is created here and disposed in the finally block.
            bool createdCache = renderParams.Direct3DCache != null;

            try
            {
                // 1) Create a viewport and use that as a clipping rectangle (the viewport will clip the screen within the graphics object)
                if (!createdCache)
                    renderParams.Direct3DCache = new Direct3DUtilitiesCache();

                Rectangle viewportRect = new Rectangle(0, 0, renderParams.TotalCanvasWidth, renderParams.TotalCanvasHeight);
                using (GraphicsPath gp = new GraphicsPath())
                {
                    gp.AddRectangle(viewportRect);
                    Pen clippingPen = new Pen(Color.Transparent);
                    graphics.DrawPath(clippingPen, gp);
                    clippingPen.Dispose();

                    RectangleF regionBounds = new RectangleF(0, 0, renderParams.TotalCanvasWidth, renderParams.TotalCanvasHeight);

                    // A device in the cache selects the Direct3D path. Without one, rendering
                    // falls back to WPF on a separate thread.
                    if (renderParams.Direct3DCache.Device != null)
                    {
                        // 5) Render the scene and setup the final scene into the form.
                        byte[] bitmap = GetBitmapFrom3DPrimes(primes, renderParams);

                        if (renderParams.UseSmoothing)
                        {
                            graphics.SmoothingMode = SmoothingMode.HighQuality;
                        }

                        // The returned bytes are an encoded image that System.Drawing.Bitmap can
                        // decode from a stream.
                        using (MemoryStream ms = new MemoryStream(bitmap))
                        using (Bitmap bmp = new Bitmap(ms))
                        {
                            PrimeHelper.DoDrawImage(bmp, graphics, regionBounds, gp);
                        }
                    }
                    else
                    {
                        DoRender3DParams dr = new DoRender3DParams();
                        dr.Primes = primes;
                        dr.TotalCanvasWidth = renderParams.TotalCanvasWidth;
                        dr.TotalCanvasHeight = renderParams.TotalCanvasHeight;
                        dr.Graphics = graphics;
                        dr.RegionBounds = regionBounds;
                        dr.GP = gp;

                        // WPF rendering needs an STA thread, so the work is moved off the calling
                        // thread.
                        Thread t = new Thread(DoRender3D);
                        t.SetApartmentState(ApartmentState.STA); // set to WPF threads
                        t.Start(dr);
                        // Blocks the caller until the WPF render has finished drawing onto the
                        // shared Graphics, checking every 100 ms.
                        while (t != null && t.IsAlive)
                        {
                            Thread.Sleep(100);
                        }

                        // Exceptions on the worker thread are stored in dr.Error rather than
                        // thrown, so they are rethrown here, wrapped, on the calling thread.
                        if (dr.Error != null)
                            throw new System.ApplicationException("Failed to render the drawing using the WPF framework. If you are unable to resolve this error, consider changing to a display adapter that supports Direct3D.", dr.Error);
                    }
                }
            }
            finally
            {
                // Dispose only a cache this call created, so a cache the caller passed in survives
                // across calls.
                if (!createdCache && renderParams.Direct3DCache != null)
                {
                    renderParams.Direct3DCache.Dispose();
                    renderParams.Direct3DCache = null;
                }
            }
        }

        private static void DoRender3D(object data)
        {
            DoRender3DParams parms = data as DoRender3DParams;
            if (parms != null)
            {
                try
                {
                    RenderControl3D render3D = new RenderControl3D();

                    var cont = new PrimeContainer();
                    foreach (var item in parms.Primes)
                    {
                        cont.AddPrime(item.Item1);
                    }

                    ArrayList list = new ArrayList();
                    list.Add(cont);
                    render3D.PrimeContainers = list;

                    using (Bitmap bitmap = render3D.GetImage(parms.TotalCanvasWidth, parms.TotalCanvasHeight))
                    {
                        PrimeHelper.DoDrawImage(bitmap, parms.Graphics, parms.RegionBounds, parms.GP);
                    }
                }
                catch (Exception ex)
                {
                    // Capture instead of rethrow: an unhandled exception on this thread would not
                    // reach the caller waiting on it.
                    parms.Error = ex;
                }
            }
        }

        private static byte[] GetBitmapFrom3DPrimes(List<Tuple<IDrawItems, bool, PrimeContainer, LayerContainer>> primes, //(IDrawItems prime, bool fHot, PrimeContainer cont, LayerContainer layer)
                                                    RenderParams renderParams)
        {
            byte[] bytes = null;
            var direct3DCache = renderParams.Direct3DCache;
            int totalWidth = renderParams.TotalCanvasWidth;
            int totalHeight = renderParams.TotalCanvasHeight;

            using (var factory = new SharpDX.DXGI.Factory1())
            {
                var device = direct3DCache.Device;
                var context = device.ImmediateContext;

                var targetDesc = new SDD.Texture2DDescription()
                {
                    Width = totalWidth,
                    Height = totalHeight,
                    ArraySize = 1,
                    BindFlags = SDD.BindFlags.RenderTarget,
                    Usage = SDD.ResourceUsage.Default,
                    CpuAccessFlags = SDD.CpuAccessFlags.None,
                    Format = SharpDX.DXGI.Format.B8G8R8A8_UNorm,
                    MipLevels = 1,
                    OptionFlags = SDD.ResourceOptionFlags.None,
                    SampleDescription = new SharpDX.DXGI.SampleDescription(4, 0)
                };

                var vertexShaderByteCode = direct3DCache.VertexShaderByteCode;
                var pixelShaderByteCode = direct3DCache.PixelShaderByteCode;

                using (var vertexShader = new SDD.VertexShader(device, vertexShaderByteCode))
                {
                    using (var pixelShader = new SDD.PixelShader(device, pixelShaderByteCode))
                    {
                        using (var target = new SDD.Texture2D(device, targetDesc))
                        {
                            using (var targetView = new SDD.RenderTargetView(device, target))
                            {
                                // 2) Create a viewport and use that as a clipping rectangle (the viewport will clip the screen within the graphics object)
                                var viewport = new SharpDX.Viewport(0, 0, totalWidth, totalHeight);
                                context.Rasterizer.SetViewport(viewport);
                                context.InputAssembler.PrimitiveTopology = SharpDX.Direct3D.PrimitiveTopology.TriangleList;

                                double minX = double.MaxValue, maxX = double.MinValue, minY = double.MaxValue, maxY = double.MinValue, minZ = double.MaxValue, maxZ = double.MinValue;
                                List<Tuple<Model, double>> modelDist = new List<Tuple<Model, double>>();
                                foreach (var kvp in primes)
                                {
                                    // Starts at MinValue so the ref argument collects only this
                                    // model's largest depth, which is -Z in the flipped space.
                                    double distance = double.MinValue;
                                    var model = Get3DMeshModel(direct3DCache, (Draw3DMesh)kvp.Item1, kvp.Item2, device, ref minX, ref maxX, ref minY, ref maxY, ref minZ, ref distance);
                                    if (model != null)
                                    {
                                        // The key is the negated depth, so the ascending OrderBy
                                        // below draws the farthest model first. Nearer, partly
                                        // transparent meshes then blend over what lies behind
                                        // them. For example, depths 5 and 2 give keys -5 and -2,
                                        // so the model at depth 5 is drawn first.
                                        modelDist.Add(new Tuple<Model, double>(model, -distance));
                                        if (distance > maxZ)
                                            maxZ = distance;
                                    }
                                }

                                // Centre of the combined XY bounds, used as the camera target. For
                                // example, minX 2 and maxX 10 give X = 6.
                                SharpDX.Vector3 position = new SharpDX.Vector3((float)((maxX - minX) / 2 + minX), (float)((maxY - minY) / 2 + minY), 0);

                                var samplerStateDescription = new SDD.SamplerStateDescription()
                                {
                                    AddressU = SDD.TextureAddressMode.Wrap,
                                    AddressV = SDD.TextureAddressMode.Wrap,
                                    AddressW = SDD.TextureAddressMode.Wrap,
                                    Filter = SDD.Filter.MinMagMipLinear,
                                };

                                // Byte offsets must match the Vertex layout: float4 position at 0,
                                // float4 colour at 16, float2 texcoord at 32 and float3 normal at
                                // 40.
                                var sceneInputElements = new[]
                                {
                                    new SDD.InputElement("SV_Position", 0, SharpDX.DXGI.Format.R32G32B32A32_Float, 0, 0),
                                    new SDD.InputElement("COLOR",       0, SharpDX.DXGI.Format.R32G32B32A32_Float, 16, 0),
                                    new SDD.InputElement("TEXCOORD",    0, SharpDX.DXGI.Format.R32G32_Float, 32, 0),
                                    new SDD.InputElement("NORMAL",      0, SharpDX.DXGI.Format.R32G32B32_Float, 40 ,0)
                                };

                                using (var sceneVertexInputLayout = new SDD.InputLayout(device, vertexShaderByteCode, sceneInputElements))
                                {
                                    using (var sceneTextureSampler = new SDD.SamplerState(device, samplerStateDescription))
                                    {
                                        context.InputAssembler.InputLayout = sceneVertexInputLayout;

                                        // Prepare All the stages
                                        targetDesc.Format = SharpDX.DXGI.Format.D32_Float_S8X24_UInt;
                                        targetDesc.ArraySize = 1;
                                        targetDesc.MipLevels = 1;
                                        targetDesc.Width = target.Description.Width;
                                        targetDesc.Height = target.Description.Height;
                                        targetDesc.SampleDescription = targetDesc.SampleDescription;
                                        targetDesc.BindFlags = SDD.BindFlags.DepthStencil;
                                        // Texture2DDescription is a struct, so this takes a copy
                                        // of the depth settings.
                                        var depthTargetDesc = targetDesc;

                                        var dsvDesc = new SDD.DepthStencilViewDescription()
                                        {
                                            Dimension = SDD.DepthStencilViewDimension.Texture2DMultisampled,
                                        };

                                        // Only the depth test is active. With Less and a clear
                                        // value of 1.0, a fragment is kept only if it is nearer
                                        // than what was already drawn.
                                        var depthStencilStateDesc = new SDD.DepthStencilStateDescription()
                                        {
                                            IsDepthEnabled = true,
                                            DepthComparison = SDD.Comparison.Less,
                                            DepthWriteMask = SDD.DepthWriteMask.All,
                                            IsStencilEnabled = false,
                                            StencilReadMask = 0xFF, // No Mask
                                            StencilWriteMask = 0xFF, // No Mask
                                            FrontFace = new SDD.DepthStencilOperationDescription()
                                            {
                                                Comparison = SDD.Comparison.Always,
                                                PassOperation = SDD.StencilOperation.Keep, // Don't write
                                                FailOperation = SDD.StencilOperation.Keep,
                                                DepthFailOperation = SDD.StencilOperation.Increment,
                                            },
                                            BackFace = new SDD.DepthStencilOperationDescription()
                                            {
                                                Comparison = SDD.Comparison.Always,
                                                PassOperation = SDD.StencilOperation.Keep, // Don't write
                                                FailOperation = SDD.StencilOperation.Keep,
                                                DepthFailOperation = SDD.StencilOperation.Decrement,
                                            }
                                        };

                                        var rasterizerDesc = SDD.RasterizerStateDescription.Default();
                                        rasterizerDesc.IsMultisampleEnabled = true;
                                        // Triangles wound counter-clockwise are treated as front
                                        // faces.
                                        rasterizerDesc.IsFrontCounterClockwise = true;

                                        using (var rasterizerState = new SDD.RasterizerState(device, rasterizerDesc))
                                        {
                                            using (var vsConstantBuffer = new SDD.Buffer(device, SharpDX.Utilities.SizeOf<SharpDX.Matrix>(), SDD.ResourceUsage.Default, SDD.BindFlags.ConstantBuffer, SDD.CpuAccessFlags.None, SDD.ResourceOptionFlags.None, 0))
                                            {
                                                using (var psConstantBuffer = new SDD.Buffer(device, SharpDX.Utilities.SizeOf<PixelShaderBuffer>(), SDD.ResourceUsage.Default, SDD.BindFlags.ConstantBuffer, SDD.CpuAccessFlags.None, SDD.ResourceOptionFlags.None, 0))
                                                {
                                                    using (var depthTarget = new SDD.Texture2D(device, depthTargetDesc))
                                                    {
                                                        using (var depthTargetView = new SDD.DepthStencilView(device, depthTarget, dsvDesc))
                                                        {
                                                            using (var depthStencilState = new SDD.DepthStencilState(device, depthStencilStateDesc))
                                                            {
                                                                // Initialized the light, essentially our lighting values for this scene
                                                                DirectionalLight light = new DirectionalLight()
                                                                {
                                                                    Ambient = new SharpDX.Color4(0.7f, 0.7f, 0.7f, 0),
                                                                    Diffuse = new SharpDX.Color4(0.3f, 0.3f, 0.3f, 0),
                                                                    Direction = new SharpDX.Vector3(-3, -4, 7)
                                                                };
                                                                light.Direction.Normalize();

                                                                // set up the WorldViewProjection - This is really the brains of the whole operation. This is what allows us to see the model from the potition of our eye,
                                                                double fieldOfViewVertical;
                                                                // The camera sits on the negative Z axis, looking
                                                                // toward +Z at the model centre. Its distance is
                                                                // chosen so the model's XY extent plus margins fits
                                                                // the window.
                                                                double distanceEyeFromObject = CalculateCameraDistance(maxX - minX, maxY - minY, renderParams.MarginPixelsSide, renderParams.MarginPixelsTop, totalWidth, totalHeight, out fieldOfViewVertical);
                                                                SharpDX.Vector3 cameraPosition = new SharpDX.Vector3(position.X, position.Y, -(float)distanceEyeFromObject);
                                                                SharpDX.Vector3 cameraUp = SharpDX.Vector3.UnitY;

                                                                SharpDX.Matrix world = SharpDX.Matrix.Identity;
                                                                SharpDX.Matrix view = SharpDX.Matrix.LookAtLH(cameraPosition, position, cameraUp);
                                                                // Near and far planes are measured from the camera
                                                                // and padded by 0.1 on each side, so the nearest and
                                                                // farthest vertices are not clipped. For example,
                                                                // minZ 0, maxZ 4 and camera Z -20 give a near plane
                                                                // of 19.9 and a far plane of 24.1.
                                                                SharpDX.Matrix projection = SharpDX.Matrix.PerspectiveFovLH((float)fieldOfViewVertical, (float)totalWidth / (float)totalHeight, (float)minZ - cameraPosition.Z - 0.1f, (float)maxZ - cameraPosition.Z + 0.1f);
                                                                SharpDX.Matrix viewProjection = SharpDX.Matrix.Multiply(view, projection);

                                                                SharpDX.Matrix worldViewProjection = world * viewProjection;
                                                                // Transposed before upload so the shader receives
                                                                // the matrix in the layout it reads.
                                                                worldViewProjection.Transpose();

                                                                VertexShaderBuffer vertexBuffer = new VertexShaderBuffer() { WorldViewProjection = worldViewProjection };

                                                                var pixelBufferHot = new PixelShaderBuffer()
                                                                {
                                                                    EyePosition = SharpDX.Vector3.Project(cameraPosition, 0, 0, totalWidth, totalHeight, -100000, 100000, worldViewProjection),
                                                                    DirectionalLight = light,
                                                                    TransparencyFactor = 1
                                                                };

                                                                var pixelBufferNonHot = new PixelShaderBuffer()
                                                                {
                                                                    EyePosition = SharpDX.Vector3.Project(cameraPosition, 0, 0, totalWidth, totalHeight, -100000, 100000, worldViewProjection),
                                                                    DirectionalLight = light,
                                                                    TransparencyFactor = renderParams.NotHotOpacity / 255f,
                                                                };

                                                                // Cleared to transparent so areas with no mesh stay
                                                                // see-through when the image is drawn over the GDI
                                                                // graphics.
                                                                context.ClearRenderTargetView(targetView, SharpDX.Color.Transparent);
                                                                context.ClearDepthStencilView(depthTargetView, SDD.DepthStencilClearFlags.Depth, 1.0f, 0);

                                                                context.OutputMerger.DepthStencilState = depthStencilState;

                                                                context.InputAssembler.InputLayout = sceneVertexInputLayout;
                                                                context.VertexShader.SetConstantBuffer(0, vsConstantBuffer);
                                                                context.VertexShader.Set(vertexShader);
                                                                context.PixelShader.Set(pixelShader);
                                                                context.PixelShader.SetSampler(0, sceneTextureSampler);
                                                                context.PixelShader.SetConstantBuffer(1, psConstantBuffer);

                                                                context.Rasterizer.State = rasterizerState;

                                                                context.OutputMerger.SetRenderTargets(depthTargetView, targetView);

                                                                context.UpdateSubresource(ref vertexBuffer, vsConstantBuffer);

                                                                // Enable Alpha blending
                                                                SDD.BlendStateDescription desc = new SDD.BlendStateDescription();
                                                                desc.RenderTarget[0].IsBlendEnabled = true;
                                                                desc.RenderTarget[0].SourceBlend = SDD.BlendOption.SourceAlpha;
                                                                desc.RenderTarget[0].DestinationBlend = SDD.BlendOption.InverseSourceAlpha;
                                                                desc.RenderTarget[0].BlendOperation = SDD.BlendOperation.Add;
                                                                desc.RenderTarget[0].SourceAlphaBlend = SDD.BlendOption.One;
                                                                desc.RenderTarget[0].DestinationAlphaBlend = SDD.BlendOption.One;
                                                                desc.RenderTarget[0].AlphaBlendOperation = SDD.BlendOperation.Add;
                                                                desc.RenderTarget[0].RenderTargetWriteMask = SDD.ColorWriteMaskFlags.All;

                                                                using (var myBlendState = new SDD.BlendState(device, desc))
                                                                {
                                                                    context.OutputMerger.SetBlendState(myBlendState);

                                                                    // Order matters for alpha blending: back-to-front,
                                                                    // by the key built above.
                                                                    foreach (var model in modelDist.OrderBy(x => x.Item2))
                                                                    {
                                                                        // 3f) Render the meshes in the scene
                                                                        context.PixelShader.SetShaderResource(0, model.Item1.ShaderResourceView);
                                                                        context.InputAssembler.SetVertexBuffers(0, new SDD.VertexBufferBinding(model.Item1.VertexBuffer, SharpDX.Utilities.SizeOf<Vertex>(), 0));
                                                                        context.InputAssembler.SetIndexBuffer(model.Item1.IndexBuffer, SharpDX.DXGI.Format.R32_UInt, 0);

                                                                        // render mesh in hot or non hot mesh mode
                                                                        if (model.Item1.IsHot)
                                                                        {
                                                                            context.UpdateSubresource(ref pixelBufferHot, psConstantBuffer);
                                                                        }
                                                                        else
                                                                        {
                                                                            context.UpdateSubresource(ref pixelBufferNonHot, psConstantBuffer);
                                                                        }

                                                                        // Index count is three per triangle.
                                                                        context.DrawIndexed(model.Item1.Triangles.Length * 3, 0, 0);

                                                                        // Each model's GPU buffers are used for this single
                                                                        // draw only, so they are released right after it.
                                                                        model.Item1.IndexBuffer.Dispose();
                                                                        model.Item1.VertexBuffer.Dispose();
                                                                    }

                                                                    bytes = Direct3DUtilitiesCache.GetBitmap(device, target);
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                vertexShaderByteCode = null;
                pixelShaderByteCode = null;
            }

            return bytes;
        }

        private static Model Get3DMeshModel(Direct3DUtilitiesCache direct3DCache, Draw3DMesh prime, bool IsHot, SDD.Device device, ref double minX, ref double maxX, ref double minY, ref double maxY, ref double minZ, ref double maxZ)
        {
            // Every position needs a normal at the same index; a mesh with mismatched counts is
            // skipped, not drawn.
            if (prime.Positions == null || prime.Normals == null || prime.TriangleIndices == null || prime.Positions.Count != prime.Normals.Count)
                return null;

            // Colour texturing applies only when no image filename is set. If both an image and a
            // colour are set, the image wins.
            bool useColor = string.IsNullOrEmpty(prime.BrushImageFilename) && prime.TextureColor.HasValue;

            string fullBrushPath = null;
            if (!useColor)
            {
                // Image texturing needs one texture coordinate per position and an existing image
                // file; otherwise the mesh is skipped.
                if (prime.TextureCoordinates == null || string.IsNullOrEmpty(prime.BrushImageFilename) || prime.TextureCoordinates.Count != prime.Positions.Count)
                    return null;

                fullBrushPath = prime.GetFullBrushImagePath();
                if (!File.Exists(fullBrushPath))
                    return null;
            }

            List<Vertex> vertices = new List<Vertex>(prime.Positions.Count);
            for (int i = 0; i < prime.Positions.Count; i++)
            {
                Point3D pos = prime.Positions[i];
                if (pos.X < minX) minX = pos.X;
                if (pos.X > maxX) maxX = pos.X;
                if (pos.Y < minY) minY = pos.Y;
                if (pos.Y > maxY) maxY = pos.Y;
                // Z is negated for positions, bounds and normals alike, to match the left-handed
                // view and projection built by the caller.
                if (-pos.Z < minZ) minZ = -pos.Z;
                if (-pos.Z > maxZ) maxZ = -pos.Z;
                vertices.Add(new Vertex(new SharpDX.Vector4((float)pos.X, (float)pos.Y, -(float)pos.Z, 1), (SharpDX.Color4)new SharpDX.Color(1, 1, 1, 1),
                    useColor ? new SharpDX.Vector2(0, 0) : new SharpDX.Vector2((float)prime.TextureCoordinates[i].X, (float)prime.TextureCoordinates[i].Y),
                    new SharpDX.Vector3((float)prime.Normals[i].X, (float)prime.Normals[i].Y, (float)(-prime.Normals[i].Z))));
            }

            List<TriangleIndex> triangles = new List<TriangleIndex>(prime.TriangleIndices.Count / 3);
            // Indices are grouped in threes and any trailing one or two are ignored. For example,
            // 7 indices give 2 triangles.
            for (int i = 0; i + 2 < prime.TriangleIndices.Count; i += 3)
                triangles.Add(new TriangleIndex((uint)prime.TriangleIndices[i], (uint)prime.TriangleIndices[i + 1], (uint)prime.TriangleIndices[i + 2]));

            var model = new Model(vertices.ToArray(), triangles.ToArray(), IsHot);
            model.VertexBuffer = Direct3DUtilitiesCache.CreateBuffer(device, SDD.BindFlags.VertexBuffer, model.Vertices);
            model.IndexBuffer = Direct3DUtilitiesCache.CreateBuffer(device, SDD.BindFlags.IndexBuffer, model.Triangles);

            // A solid colour is supplied as a shader resource so the same pixel shader samples it
            // like an image.
            if (useColor)
            {
                model.ShaderResourceView = direct3DCache.GetShaderResourceFromColor(device, prime.TextureColor.Value);
            }
            else
            {
                model.ShaderResourceView = direct3DCache.GetShaderResourceFromFile(device, fullBrushPath);
            }

            return model;
        }

        /// <summary>
        /// Calculates the camera distance from the model.
        /// </summary>
        /// <param name="modelWidth">The max width of the model</param>
        /// <param name="modelHeight">The max height of the model</param>
        /// <param name="leftMargin">The left margin</param>
        /// <param name="bottomMargin">The bottom margin</param>
        /// <param name="windowWidth">The width of the camera window (in pixels)</param>
        /// <param name="windowHeight">The height of the camera window (in pixels)</param>
        /// <param name="fieldOfViewVertical">The vertical field of view of the camera (in radians)</param>
        /// <returns>The necessary camera distance to show the entire model on the viewport</returns>
        public static double CalculateCameraDistance(double modelWidth, double modelHeight, double leftMargin, double bottomMargin, double windowWidth, double windowHeight, out double fieldOfViewVertical)
        {
            // The horizontal field of view is fixed. Only the camera distance varies, so the model
            // itself is never rescaled.
            double fieldOfViewHorizontalDeg = HORIZONTAL_FIELD_OF_VIEW;

            // The margins enlarge the area to fit. For example, a margin of 50 on a height of 500
            // gives a factor of 1 + 100/500 = 1.2. Note that the "Horz" factor is built from the
            // height and applied to the vertical fit.
            double modelScaleHorz = 1 + 2 * bottomMargin / windowHeight;
            double modelScaleVert = 1 + 2 * leftMargin / windowWidth;

            // step 1: figure out the necessary distance with the horizontal model scaling and the user's desired camera field of view.
            // This will give us a distance that best presents the entire model on the screen.

            double fieldOfViewHorizontaRads = fieldOfViewHorizontalDeg * Math.PI / 180;
            // Distance at which half the scaled width fills half the horizontal angle. For
            // example, width 100 with factor 1.1 gives 55 / tan(22.5°), about 132.8.
            double distHorz = modelWidth / 2 * modelScaleVert / Math.Tan(fieldOfViewHorizontaRads / 2);

            // step 2: figure out the necessary distance with the vertical model scaling and the user's desired camera field of view.

            fieldOfViewVertical = 2 * Math.Atan(Math.Tan(fieldOfViewHorizontaRads / 2) * windowHeight / windowWidth);
            // The vertical angle follows from the window aspect ratio. For example, 1000x500 gives
            // 2·atan(tan(22.5°)·0.5), about 23.4°. The same half-extent formula then gives the
            // vertical distance.
            double distVert = modelHeight / 2 * modelScaleHorz / Math.Tan(fieldOfViewVertical / 2);

            // step 3: Return the max distance to get the model from the XY plane, before machining the model's position.
            return Math.Max(distHorz, distVert);
        }

        /// <summary>
        /// Returns an XML serialization of this Prime.
        /// </summary>
        /// <param name="myXmlTextWriter">The XmlWriter to add document contents to.</param>
        public override void GetSerialization(XmlWriter myXmlTextWriter)
        {
            var formatInfo = System.Globalization.CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("Draw3DMesh");
            // The XML version is independent of the binary serialization version.
            myXmlTextWriter.WriteAttributeString("version", "1");
            base.GetSerialization(myXmlTextWriter);

            if (Positions != null)
            {
                myXmlTextWriter.WriteStartElement("Positions");
                foreach (Point3D p in Positions)
                {
                    myXmlTextWriter.WriteStartElement("Position");
                    // G17 with invariant culture writes doubles so they parse back to the same
                    // value.
                    myXmlTextWriter.WriteAttributeString("X", p.X.ToString("G17", formatInfo));
                    myXmlTextWriter.WriteAttributeString("Y", p.Y.ToString("G17", formatInfo));
                    myXmlTextWriter.WriteAttributeString("Z", p.Z.ToString("G17", formatInfo));
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }
            if (Normals != null)
            {
                myXmlTextWriter.WriteStartElement("Normals");
                foreach (Vector3D p in Normals)
                {
                    myXmlTextWriter.WriteStartElement("Normal");
                    myXmlTextWriter.WriteAttributeString("X", p.X.ToString("G17", formatInfo));
                    myXmlTextWriter.WriteAttributeString("Y", p.Y.ToString("G17", formatInfo));
                    myXmlTextWriter.WriteAttributeString("Z", p.Z.ToString("G17", formatInfo));
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }
            if (TriangleIndices != null)
            {
                myXmlTextWriter.WriteStartElement("TriangleIndices");
                foreach (int i in TriangleIndices)
                {
                    myXmlTextWriter.WriteStartElement("Index");
                    myXmlTextWriter.WriteAttributeString("value", i.ToString(formatInfo));
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }
            if (TextureCoordinates != null)
            {
                myXmlTextWriter.WriteStartElement("TextureCoordinates");
                foreach (System.Windows.Point p in TextureCoordinates)
                {
                    myXmlTextWriter.WriteStartElement("TextureCoordinate");
                    myXmlTextWriter.WriteAttributeString("X", p.X.ToString("G17", formatInfo));
                    myXmlTextWriter.WriteAttributeString("Y", p.Y.ToString("G17", formatInfo));
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();
            }
            if (BrushImageFilename != null)
            {
                myXmlTextWriter.WriteStartElement("BrushImageFilename");
                myXmlTextWriter.WriteAttributeString("value", BrushImageFilename.ToString(formatInfo));
                myXmlTextWriter.WriteEndElement();
            }
            if (ImageRelativePath != null)
            {
                myXmlTextWriter.WriteStartElement("ImageRelativePath");
                myXmlTextWriter.WriteAttributeString("value", ImageRelativePath.ToString(formatInfo));
                myXmlTextWriter.WriteEndElement();
            }
            if (this.TextureColor.HasValue == true)
            {
                myXmlTextWriter.WriteStartElement("TextureColor");
                myXmlTextWriter.WriteAttributeString("value", MyUtility.ConvertColorToString(this.TextureColor.Value));
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteStartElement("Hidden");
            myXmlTextWriter.WriteAttributeString("value", Hidden.ToString(formatInfo));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Reads the XML encoded serializaion string in and configures this Prime to match the Prime it was Serialized from.
        /// </summary>
        /// <param name="node">The base XmlNode</param>
        public override void LoadSerialization(XmlNode node)
        {
            base.LoadSerialization(node);
            XmlNode xnode;
            IFormatProvider formatInfo = System.Globalization.CultureInfo.InvariantCulture;
            // A CultureInfo attribute on the node overrides invariant parsing. GetSerialization
            // here writes invariant text and no such attribute.
            if (node.Attributes != null)
            {
                xnode = node.Attributes.GetNamedItem("CultureInfo");
                if (xnode != null)
                    formatInfo = new System.Globalization.CultureInfo(xnode.Value, true);
            }

            //read data
            xnode = node.SelectSingleNode("Positions");
            if (xnode != null)
            {
                // The child count is only a capacity hint; children with other names are skipped.
                Positions = new List<Point3D>(xnode.ChildNodes.Count);
                foreach (XmlNode n in xnode.ChildNodes)
                {
                    if (n.Name != "Position")
                        continue;

                    Point3D p = new Point3D();
                    p.X = double.Parse(n.Attributes["X"].Value, formatInfo);
                    p.Y = double.Parse(n.Attributes["Y"].Value, formatInfo);
                    p.Z = double.Parse(n.Attributes["Z"].Value, formatInfo);
                    Positions.Add(p);
                }
            }
            xnode = node.SelectSingleNode("Normals");
            if (xnode != null)
            {
                Normals = new List<Vector3D>(xnode.ChildNodes.Count);
                foreach (XmlNode n in xnode.ChildNodes)
                {
                    if (n.Name != "Normal")
                        continue;

                    Vector3D p = new Vector3D();
                    p.X = double.Parse(n.Attributes["X"].Value, formatInfo);
                    p.Y = double.Parse(n.Attributes["Y"].Value, formatInfo);
                    p.Z = double.Parse(n.Attributes["Z"].Value, formatInfo);
                    Normals.Add(p);
                }
            }
            xnode = node.SelectSingleNode("TriangleIndices");
            if (xnode != null)
            {
                TriangleIndices = new List<int>(xnode.ChildNodes.Count);
                foreach (XmlNode n in xnode.ChildNodes)
                {
                    if (n.Name == "Index")
                        TriangleIndices.Add(int.Parse(MyUtility.GetAttrValue(n, 0), formatInfo));
                }
            }
            xnode = node.SelectSingleNode("TextureCoordinates");
            if (xnode != null)
            {
                TextureCoordinates = new List<System.Windows.Point>(xnode.ChildNodes.Count);
                foreach (XmlNode n in xnode.ChildNodes)
                {
                    if (n.Name != "TextureCoordinate")
                        continue;

                    System.Windows.Point p = new System.Windows.Point();
                    p.X = double.Parse(n.Attributes["X"].Value, formatInfo);
                    p.Y = double.Parse(n.Attributes["Y"].Value, formatInfo);
                    TextureCoordinates.Add(p);
                }
            }

            xnode = node.SelectSingleNode("BrushImageFilename");
            if (xnode != null)
                BrushImageFilename = MyUtility.GetAttrValue(xnode, 0);

            xnode = node.SelectSingleNode("ImageRelativePath");
            if (xnode != null)
                ImageRelativePath = MyUtility.GetAttrValue(xnode, 0);

            xnode = node.SelectSingleNode("Hidden");
            if (xnode != null)
                Hidden = Convert.ToBoolean(MyUtility.GetAttrValue(xnode, 0), formatInfo);

            TextureColor = MyUtility.LoadColorSerialization(node, null, "TextureColor", null);
        }

        // This Prime knows how to serialize itself into binary serialization format when instructed to, using the "fast" method.
        /// <summary>
        /// Get the custom binary serialization as a packed string
        /// </summary>
        /// <param name="writer">The serialization writer to write to.</param>
        /// <param name="CalledFromParent">True if being called from a parent Prime's binary serialization, false otherwise.</param>
        /// <returns>The serialized data</returns>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //write the specific version ID for saving this type of Prime into Binary
            writer.WriteOptimized(m_iBinarySerializeVersion);
            //write the base ADrawItems serialization
            GetBaseSerialization(writer);

            Draw3DMeshSerializationFlags flags = 0;
            if (Positions == null)
                flags |= Draw3DMeshSerializationFlags.PositionsIsNull;
            if (Normals == null)
                flags |= Draw3DMeshSerializationFlags.NormalsIsNull;
            if (TriangleIndices == null)
                flags |= Draw3DMeshSerializationFlags.TriangleIndiciesIsNull;
            if (TextureCoordinates == null)
                flags |= Draw3DMeshSerializationFlags.TextureCoordinatesIsNull;
            if (BrushImageFilename == null)
                flags |= Draw3DMeshSerializationFlags.BrushImageFilenameIsNull;
            if (ImageRelativePath == null)
                flags |= Draw3DMeshSerializationFlags.ImageRelativePathIsNull;
            // This flag is inverted relative to the others: it is set when a colour is present.
            if (TextureColor != null)
                flags |= Draw3DMeshSerializationFlags.TextureColorIsNotNull;

            writer.WriteOptimized((Int16)flags);

            if (Positions != null)
            {
                writer.WriteOptimized(Positions.Count);
                foreach (Point3D point in Positions)
                {
                    writer.Write(point.X);
                    writer.Write(point.Y);
                    writer.Write(point.Z);
                }
            }
            if (Normals != null)
            {
                writer.WriteOptimized(Normals.Count);
                foreach (Vector3D vect in Normals)
                {
                    writer.Write(vect.X);
                    writer.Write(vect.Y);
                    writer.Write(vect.Z);
                }
            }
            if (TriangleIndices != null)
            {
                writer.WriteOptimized(TriangleIndices.Count);
                foreach (int index in TriangleIndices)
                {
                    writer.WriteOptimized(index);
                }
            }
            if (TextureCoordinates != null)
            {
                writer.WriteOptimized(TextureCoordinates.Count);
                foreach (System.Windows.Point point in TextureCoordinates)
                {
                    writer.Write(point.X);
                    writer.Write(point.Y);
                }
            }
            if (BrushImageFilename != null)
                writer.Write(BrushImageFilename);
            if (ImageRelativePath != null)
                writer.Write(ImageRelativePath);
            if (TextureColor != null)
                writer.Write(MyUtility.ConvertColorToString(TextureColor.Value));

            writer.Write(Hidden);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// These bit values are stored in saved binary data; renumbering them would misread
        /// existing files.
        /// </summary>
        [Flags]
        private enum Draw3DMeshSerializationFlags
        {
            PositionsIsNull = 0x01,
            TriangleIndiciesIsNull = 0x02,
            NormalsIsNull = 0x04,
            TextureCoordinatesIsNull = 0x08,
            BrushImageFilenameIsNull = 0x10,
            ImageRelativePathIsNull = 0x20,
            TextureColorIsNotNull = 0x40,
        }

        #endregion
    }
}
