/*
 * A WPF control that draws cloned prime containers as 3D meshes and lets the user select them with
 * left clicks. Setting PrimeContainers and then calling Redraw or SetActiveImageItems leads to
 * OnRender, which rebuilds the whole scene through RedrawPrimes and Add3DMesh, giving
 * image-textured selected meshes full opacity and others NotHotOpacity. The selection list
 * m_lHotIDs is shared by rendering, SelectedImageIDs and the mouse-up handler, which toggles
 * entries, lets BeforeSelectedOrUnselectedImage veto or extend the change, and raises
 * OnSelectedImages when the set changed. Zoom, rotation and pan transforms are combined into the
 * camera transform; GetImage renders the control to a bitmap.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Effects;
using System.Windows.Media.Media3D;
using System.Windows.Shapes;
using DorroTo.RenderControl.Primes;

namespace DorroTo.RenderControl
{
	public partial class RenderControl3D : System.Windows.Controls.UserControl
	{
		/// <summary>
		/// Clones of the containers given to PrimeContainers; RedrawPrimes reads it on every render
		/// and the mouse-up handler maps hit meshes back to containers through it. While it is null
		/// nothing is drawn.
		/// </summary>
		private PrimeContainerList m_lPrimeContainers;

		/// <summary>
		/// IDs of the selected containers; SelectedImageIDs hands out this same list instance, so
		/// callers see later changes and can alter it.
		/// </summary>
		List<Guid> m_lHotIDs;

        //control left and middle mouse buttons
        private bool m_bLeftButtonDown;

        /// <summary>
        /// Last mouse point projected onto the virtual sphere by Get3DPositionFromClick; (0,0,1) is
        /// the sphere point under the center of the area.
        /// </summary>
        Vector3D m_oPreviousPosition3D = new Vector3D(0, 0, 1);
		Point m_oPreviousPosition;
		/// <summary>
		/// Set as the camera transform in RedrawPrimes; its children run zoom, then rotation, then
		/// translation, and the mouse handlers change those three field objects in place rather
		/// than rebuilding the group.
		/// </summary>
		Transform3DGroup m_oCombinedTransform;
		ScaleTransform3D m_oZoomTransform = new ScaleTransform3D();
		AxisAngleRotation3D m_oAxisRotation = new AxisAngleRotation3D();
		TranslateTransform3D m_oTranslationTransform = new TranslateTransform3D();

		public RenderControl3D()
		{
			InitializeComponent();

			m_oCombinedTransform = new Transform3DGroup();
			m_oCombinedTransform.Children.Add(m_oZoomTransform);
			m_oCombinedTransform.Children.Add(new RotateTransform3D(m_oAxisRotation));
			m_oCombinedTransform.Children.Add(m_oTranslationTransform);

			m_lHotIDs = new List<Guid>();
			// Unselected meshes are drawn fully opaque until a caller lowers this value.
			this.NotHotOpacity = 1.0;
		}

		#region Public interface
		public event RenderControl.BeforeSelectedOrUnselectedImageHandler BeforeSelectedOrUnselectedImage;

		public event RenderControl.OnSelectedImagesHandler OnSelectedImages;

        [DefaultValue(false)]
        public bool AllowRotationAndZoom { get { return false; } }

		/// <summary>
		/// Gets the Image Object that are currently selected.
		/// </summary>
		public List<Guid> SelectedImageIDs { get { return m_lHotIDs; } }

		/// <summary>
		/// Replaces the selection with windowIDs, dropping repeated IDs, and schedules a repaint
		/// through OnRender; OnSelectedImages is not raised here. A null list throws in the foreach
		/// after the old selection has already been cleared.
		/// </summary>
		public void SetActiveImageItems(List<Guid> windowIDs)
		{
			m_lHotIDs.Clear();
			foreach (var ID in windowIDs)
			{
				if (!m_lHotIDs.Contains(ID))
					m_lHotIDs.Add(ID);
			}
            InvalidateVisual();
		}

		/// <summary>
		/// Used only for the image brush and the red missing-file brush of unselected meshes;
		/// selected ones always get 1.
		/// </summary>
		[Browsable(false)]
		public double NotHotOpacity { get; set; }

		/// <summary>
		/// Sets the DXFImage object that represents the image contained in the user control.
		/// </summary>
		public ArrayList PrimeContainers
		{
			// Stores a GetClone copy of each element in a new list sized to value.Count; every
			// element must be a PrimeContainer or the foreach cast throws, and a null value throws
			// on Count. Setting it does not invalidate the control, so call Redraw to show the new
			// content.
			set
			{
				m_lPrimeContainers = new PrimeContainerList(value.Count);
				foreach (PrimeContainer primeContainer in value)
				{
					m_lPrimeContainers.Add(primeContainer.GetClone());
				}
			}
			get { return m_lPrimeContainers; }
		}

		/// <summary>
		/// Forces the user control to redraw the image.
		/// </summary>
		public bool Redraw()
		{
			this.InvalidateVisual();
			return true;
		}

		#endregion //Public Interface

		#region Graphics

		/// <summary>
		/// Rebuilds the 3D scene on every WPF render pass, skipping hidden or collapsed controls
		/// and the designer.
		/// </summary>
		protected override void OnRender(DrawingContext drawingContext)
		{
			base.OnRender(drawingContext);

			if (Visibility != Visibility.Visible)
				return;

			if (DesignerProperties.GetIsInDesignMode(this))
				return;

			RedrawPrimes();
		}

		/// <summary>
		/// Clears and refills m_oModel3DGroup: two lights, then each mesh from GetPrimesForDrawing
		/// in ascending order of its highest Z, then centers the model and places the camera.
		/// Always returns true; with no containers the group stays empty and the camera is left as
		/// it was.
		/// </summary>
		private bool RedrawPrimes()
		{
			m_oModel3DGroup.Children.Clear();

			if (m_lPrimeContainers != null)
			{
				var defaultLight = new System.Windows.Media.Media3D.DirectionalLight(Colors.White, new Vector3D(-3, -4, -7));
				m_oModel3DGroup.Children.Add(defaultLight);

				var ambientLight = new AmbientLight(Colors.DarkGray);
				m_oModel3DGroup.Children.Add(ambientLight);

				// X/Y bounds over every vertex of every mesh, used for centering and camera
				// distance; Z is tracked per mesh for sorting instead.
				double meshMinX = double.MaxValue, meshMinY = double.MaxValue, meshMaxX = double.MinValue, meshMaxY = double.MinValue;
				LayerContainer imageProps;

				var lOrderedList = new List<Tuple<double, bool, IDrawItems>>();

				// The selection list goes in, and the second value of each returned item is handed
				// to Add3DMesh as that mesh's selected flag.
				var lToDraw = RenderDrawing.GetPrimesForDrawing(m_lPrimeContainers, null, m_lHotIDs, out imageProps, 
					false, false, false, false, null, true);
				foreach (var primeHolder in lToDraw)
				{
					var o3DPrime = primeHolder.Item1 as Draw3DMesh;
					// A mesh with no positions keeps double.MinValue here and therefore sorts
					// first.
					var lastAddedMaxZ = double.MinValue;
					foreach (Point3D position in o3DPrime.Positions)
					{
						if (position.X < meshMinX)
							meshMinX = position.X;
						if (position.X > meshMaxX)
							meshMaxX = position.X;
						if (position.Y < meshMinY)
							meshMinY = position.Y;
						if (position.Y > meshMaxY)
							meshMaxY = position.Y;

						if (position.Z > lastAddedMaxZ)
							lastAddedMaxZ = position.Z;
					}
					lOrderedList.Add(new Tuple<double, bool, IDrawItems>(lastAddedMaxZ, primeHolder.Item2, primeHolder.Item1));
				}
				
				//orders the 3D meshes by their highest Z value before drawing.  Otherwise transparency rendering doesn't work well because
				//the renderer doesn't know which mesh to draw first.
				foreach (var meshHolder in lOrderedList.OrderBy(x => x.Item1))
				{
					var o3DPrime = meshHolder.Item3 as Draw3DMesh;
					Add3DMesh(o3DPrime, meshHolder.Item2);
				}

				// The bounds hold real values only when at least one mesh was added; with the two
				// lights alone they would still be MaxValue/MinValue.
				if (m_oModel3DGroup.Children.Any(x => x is GeometryModel3D))
				{
					// Moves the center of the X/Y bounds to the origin, e.g. X from 2 to 10 and Y
					// from 0 to 4 gives an offset of (-6, -2, 0); Z is not shifted.
					m_oModel3DGroup.Transform = new TranslateTransform3D(-(meshMaxX + meshMinX) / 2, -(meshMaxY + meshMinY) / 2, 0);

					double fieldOfView;
					// The distance depends on the bounds' width and height and the viewport's
					// current size; the camera below uses a fixed 45 degree field of view.
					var dDistance = Draw3DMesh.CalculateCameraDistance(meshMaxX - meshMinX, meshMaxY - meshMinY, 10, 10, m_oViewport.ActualWidth, m_oViewport.ActualHeight, out fieldOfView);
					var cameraPosition = new Point3D(0, 0, dDistance);
					var cameraDirection = new Vector3D(0, 0, -1);
					var cameraUpDirection = new Vector3D(0, 1, 0);

					m_oViewport.Camera = new PerspectiveCamera(cameraPosition, cameraDirection, cameraUpDirection, 45);
					// Zoom, rotation and pan act on the camera through the shared group, so the
					// model itself carries only the centering transform.
					m_oViewport.Camera.Transform = m_oCombinedTransform;
				}
			}
			return true;
		}

		/// <summary>
		/// Turns one Draw3DMesh into a frozen GeometryModel3D and appends it to the model group;
		/// hot selects full opacity, otherwise NotHotOpacity applies.
		/// </summary>
		private void Add3DMesh(Draw3DMesh o3DPrime, bool hot)
		{
			var mesh = new MeshGeometry3D();
			mesh.Positions = new Point3DCollection(o3DPrime.Positions);
			mesh.Normals = new Vector3DCollection(o3DPrime.Normals);
			mesh.TriangleIndices = new Int32Collection(o3DPrime.TriangleIndices);

			GeometryModel3D modelMesh = new GeometryModel3D();
			modelMesh.Geometry = mesh;

			var opacity = hot ? 1 : this.NotHotOpacity;
			System.Windows.Media.Media3D.Material mat;
			
			// Three material cases: a solid TextureColor when there is no image file name, the
			// mesh isn't hidden and a color is set; a fully transparent white specular material
			// for every other case without a usable image, which keeps the mesh hit-testable; or
			// an image brush when file name and root directory are both set and the mesh isn't
			// hidden. The solid color keeps its own alpha and ignores the opacity.
			if (string.IsNullOrEmpty(o3DPrime.BrushImageFilename) || string.IsNullOrEmpty(o3DPrime.ImageRootDir) || o3DPrime.Hidden)
			{
				//No image: draw a nearly blank transparent mesh so that we can select it
				if (string.IsNullOrEmpty(o3DPrime.BrushImageFilename) && !o3DPrime.Hidden && o3DPrime.TextureColor != null)
				{
					var brushColor = System.Windows.Media.Color.FromArgb(o3DPrime.TextureColor.Value.A, o3DPrime.TextureColor.Value.R, o3DPrime.TextureColor.Value.G, o3DPrime.TextureColor.Value.B);
					mat = new DiffuseMaterial(new SolidColorBrush(brushColor));
				}
				else
					mat = new SpecularMaterial(new SolidColorBrush(System.Windows.Media.Colors.White) { Opacity = 0 }, 1);
			}
			else
			{
				var imagePath = o3DPrime.GetFullBrushImagePath();
				mesh.TextureCoordinates = new PointCollection(o3DPrime.TextureCoordinates);
				Brush brush;
				if (System.IO.File.Exists(imagePath))
				{
					var tiledBrush = new ImageBrush(
						 new System.Windows.Media.Imaging.BitmapImage(new Uri(imagePath, UriKind.Absolute)));
					tiledBrush.Opacity = opacity;
					// When no coordinate exceeds 1.0 on X or Y the brush viewport switches to
					// absolute units; any coordinate above 1.0 keeps the default relative units.
					if (!mesh.TextureCoordinates.Any(coord => coord.X > 1.0 || coord.Y > 1.0))
						tiledBrush.ViewportUnits = BrushMappingMode.Absolute;
					brush = tiledBrush;
				}
				else
					brush = new SolidColorBrush(System.Windows.Media.Colors.Red) { Opacity = opacity };
				// A missing image file gives a red brush at the same opacity instead.
				mat = new DiffuseMaterial(brush);
			}
			
			modelMesh.Material = mat;

			modelMesh.Freeze();
			m_oModel3DGroup.Children.Add(modelMesh);
		}

		#endregion //Graphics

		#region Mouse Handling

		/// <summary>
		/// Left button only sets a flag here, since selection happens on mouse-up. Middle and right
		/// buttons, only when AllowRotationAndZoom is true, capture the mouse and record the start
		/// point for panning or sphere rotation, and a right double-click resets rotation and zoom.
		/// </summary>
		void m_oCaptureBorder_MouseDown(object sender, MouseButtonEventArgs e)
		{
			if (e.MiddleButton == MouseButtonState.Pressed && AllowRotationAndZoom)
			{
				// Capture and track the mouse until it is released.
				Mouse.Capture(m_oCaptureBorder, CaptureMode.Element);
				m_oPreviousPosition = e.GetPosition(m_oCaptureBorder);
			}


            if (e.RightButton == MouseButtonState.Pressed)
            {
                // Capture and track the mouse until it is released.
                if (AllowRotationAndZoom)
                {
                    Mouse.Capture(m_oCaptureBorder, CaptureMode.Element);
                    m_oPreviousPosition = e.GetPosition(m_oCaptureBorder);
                    m_oPreviousPosition3D = Get3DPositionFromClick(m_oCaptureBorder.ActualWidth, m_oCaptureBorder.ActualHeight, m_oPreviousPosition);

					if (e.ClickCount == 2)
					{
						ResetImage();
					}
                }
            }
            else if (e.LeftButton == MouseButtonState.Pressed)
            {
                // Reached only when the right button isn't pressed, so a left press during a right
                // drag is not treated as a selection click.
                m_bLeftButtonDown = true;
            }
		}

		/// <summary>
		/// Clears rotation and zoom but leaves the pan offset unchanged.
		/// </summary>
		private void ResetImage()
		{
			m_oAxisRotation.Angle = 0;
			m_oZoomTransform.ScaleX = 1;
			m_oZoomTransform.ScaleY = 1;
			m_oZoomTransform.ScaleZ = 1;
		}

		/// <summary>
		/// Releases capture, then treats a left click inside the control as a selection toggle:
		/// hit-test, map the mesh to a container, let BeforeSelectedOrUnselectedImage veto or add
		/// IDs, update m_lHotIDs, and redraw and notify only if the selected set changed.
		/// </summary>
		void m_oCaptureBorder_MouseUp(object sender, MouseButtonEventArgs e)
		{
            // When disabled this returns before releasing capture and before m_bLeftButtonDown is
            // cleared.
            if (!IsEnabled)
                return;
            
            Mouse.Capture(m_oCaptureBorder, CaptureMode.None);

            var point = e.GetPosition(m_oViewport);

            // Only the upper edges are compared with the control's size; the point is relative to
            // the viewport.
            if (m_bLeftButtonDown && point.X < this.ActualWidth && point.Y < this.ActualHeight)
			{
				// A miss or a non-mesh hit gives null, and the click then changes nothing.
				var result = VisualTreeHelper.HitTest(m_oViewport, point) as RayMeshGeometry3DHitTestResult;
				if (result != null)
				{
                    // Snapshot taken before any change, compared at the end to decide whether to
                    // redraw and notify.
                    var currentSelectedIDs = new HashSet<Guid>(m_lHotIDs);
					//if control isn't held down, deselect all elements that are currently selected
					if (!Keyboard.IsKeyDown(Key.LeftCtrl) && !Keyboard.IsKeyDown(Key.RightCtrl))
						m_lHotIDs.Clear();

                    PrimeContainer primeContainer = null;
					var hitObject = Guid.Empty;
					if (m_lPrimeContainers != null)
					{
						primeContainer = m_lPrimeContainers.FindBestMatch3D(result.MeshHit);
						if (primeContainer != null)
							hitObject = primeContainer.ID;
					}
                    // Without Ctrl the selection was just cleared, so a plain click on a selected
                    // mesh finds it not hot and selects it again alone, while Ctrl+click toggles
                    // it.
                    var isHot = m_lHotIDs.Contains(hitObject);

					bool allowCall = true;
					List<Guid> multiDrawList = null;
					// A subscriber may return false to cancel the change and may fill
					// multiDrawList with extra IDs to select together with the clicked one;
					// without a subscriber the change goes ahead with no extra IDs.
					if (this.BeforeSelectedOrUnselectedImage != null)
						allowCall = this.BeforeSelectedOrUnselectedImage(hitObject, isHot, Keyboard.IsKeyDown(Key.LeftCtrl) || Keyboard.IsKeyDown(Key.RightCtrl), out multiDrawList);

					if (allowCall)
                    {
						// Toggle the item that was clicked.
						if (!isHot)
						{
							if (multiDrawList != null)
							{
								foreach (Guid guid in multiDrawList)
								{
									if (!m_lHotIDs.Contains(guid))
										m_lHotIDs.Add(guid);
								}
							}

							m_lHotIDs.Add(hitObject);

							if (primeContainer != null)
							{
								// Selecting a container also selects the IDs of its child
								// containers, skipping ones already present.
								var containerIDs = PrimeContainer.GetPrimeContainerIDs(primeContainer.Children);
								foreach (Guid ID in containerIDs)
								{
									if (!m_lHotIDs.Contains(ID))
										m_lHotIDs.Add(ID);
								}
							}
						}
						else //Nested drawings:  the clicked drawing stays selected while its parent drawing is selected.
						{
							if (primeContainer != null && m_lPrimeContainers != null)
							{
								// A clicked container stays selected while its parent is selected;
								// it is removed only when it has no parent or the parent isn't
								// selected.
								var parentContainer = PrimeContainerList.FindParentPrimeContainer(primeContainer, m_lPrimeContainers);
								if (parentContainer == null || !m_lHotIDs.Contains(parentContainer.ID))
									m_lHotIDs.Remove(hitObject);
							}
						}

                        // SetEquals ignores order and duplicates, so only a change of membership
                        // redraws and notifies.
                        if (!currentSelectedIDs.SetEquals(m_lHotIDs))
                        {
                            // Redraws at once rather than waiting for a render pass, and hands
                            // subscribers a copy of the selection plus the clicked ID.
                            this.RedrawPrimes();
                            if (this.OnSelectedImages != null)
                                this.OnSelectedImages(new List<Guid>(m_lHotIDs), hitObject);
                        }
					}
				}
			}

			if (e.LeftButton == MouseButtonState.Released)
				m_bLeftButtonDown = false;
		}
		/// <summary>
		/// Sizes and lays out the control at width x height, paints it into a rectangle through a
		/// cached-bitmap brush, renders that at 96 DPI in Pbgra32, copies the result to the
		/// clipboard and returns it BMP-encoded as a System.Drawing.Bitmap. The control keeps the
		/// new Width and Height afterwards.
		/// </summary>
		public System.Drawing.Bitmap GetImage(int width, int height)
		{
			//converts grid3D into bitmap
			this.Height = height;
			this.Width = width;

			this.Measure(new System.Windows.Size(width, height));
			this.Arrange(new System.Windows.Rect(0, 0, width, height));

			var cachedBrush = new BitmapCacheBrush(this);
			cachedBrush.BitmapCache = new BitmapCache();

			//lets us take a snapshot of the 3D grid
			var Rect = new System.Windows.Shapes.Rectangle();
			Rect.Width = width;
			Rect.Height = height;
			Rect.Fill = cachedBrush;

			Rect.Arrange(new System.Windows.Rect(0, 0, width, height));
			Rect.UpdateLayout();

			System.Windows.Media.Imaging.RenderTargetBitmap render = new System.Windows.Media.Imaging.RenderTargetBitmap(width, height, 96, 96, PixelFormats.Pbgra32);
			render.Render(Rect);

			var encoder = new System.Windows.Media.Imaging.BmpBitmapEncoder();
			encoder.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(render));
			Clipboard.SetImage(render);
			var stream = new System.IO.MemoryStream();
			encoder.Save(stream);

			// The memory stream stays open, which a System.Drawing.Bitmap built from a stream
			// needs for its lifetime.
			return new System.Drawing.Bitmap(stream);
		}

		/// <summary>
		/// Arcball rotation: the previous and current sphere points give an axis (their cross
		/// product) and an angle, which are composed with the current rotation and written back to
		/// m_oAxisRotation.
		/// </summary>
		private void TrackRotation(Point currentPosition)
		{
			var pos3d = Get3DPositionFromClick(m_oCaptureBorder.ActualWidth, m_oCaptureBorder.ActualHeight, currentPosition);
			var rotationAxis = Vector3D.CrossProduct(m_oPreviousPosition3D, pos3d);

			// Identical or exactly opposite points give a zero axis, which the Quaternion
			// constructor can't take; returning here also leaves m_oPreviousPosition3D unchanged.
			if (rotationAxis.X == 0 && rotationAxis.Y == 0 && rotationAxis.Z == 0)
				return;

			// AngleBetween returns degrees, the unit Quaternion and AxisAngleRotation3D use.
			double rotationAngle = Vector3D.AngleBetween(m_oPreviousPosition3D, pos3d);
			Quaternion rotation = new Quaternion(rotationAxis, -rotationAngle);

			var quaternion = new Quaternion(this.m_oAxisRotation.Axis, this.m_oAxisRotation.Angle);
			quaternion *= rotation;

			this.m_oAxisRotation.Axis = quaternion.Axis;
			this.m_oAxisRotation.Angle = quaternion.Angle;

			m_oPreviousPosition3D = pos3d;
		}

		/// <summary>
		/// Maps a point to -1..1 on X and Y, with Y pointing up, and lifts it onto a unit sphere.
		/// Example: area 200x100, point (150, 25) gives X = 0.5, Y = 0.5, Z = sqrt(0.5) ≈ 0.707.
		/// </summary>
		private Vector3D Get3DPositionFromClick(double windowWidth, double windowHeight, Point point)
		{
			var X = (point.X / (windowWidth / 2)) - 1;
			var Y = 1 - (point.Y / (windowHeight / 2));
			// Outside the unit circle the absolute value keeps Z real, e.g. corner (1, 1) gives Z
			// = 1, so such vectors are off the sphere and not normalized.
			var Z = Math.Sqrt(Math.Abs(1 - (X * X) - (Y * Y)));    // Pythagoras
            return new Vector3D(X, Y, Z);
		}

		/// <summary>
		/// Pans by a tenth of the mouse movement, subtracting Y because screen Y grows downward;
		/// moving 20 pixels right gives offset.X = -20 and lowers OffsetX by 2. MouseMove updates
		/// m_oPreviousPosition after each call.
		/// </summary>
		private void TrackTranslation(Point currentPosition)
		{
			var offset = m_oPreviousPosition - currentPosition;
			m_oTranslationTransform.OffsetX += offset.X / 10;
			m_oTranslationTransform.OffsetY -= offset.Y / 10;
		}

		void m_oCaptureBorder_MouseWheel(object sender, MouseWheelEventArgs e)
		{
			if (AllowRotationAndZoom)
			{
				// The factor is exponential in the delta, so steps combine multiplicatively: 120
				// gives exp(-0.024) ≈ 0.976 and -120 gives ≈ 1.024, which cancels it.
				double scale = Math.Exp(-(e.Delta / 5000.0));
				m_oZoomTransform.ScaleX *= scale;
				m_oZoomTransform.ScaleY *= scale;
				m_oZoomTransform.ScaleZ *= scale;
				e.Handled = true;
			}
		}

		/// <summary>
		/// Rotates with the right button or pans with the middle one when AllowRotationAndZoom is
		/// true, and always records the current point so the next move measures from here.
		/// </summary>
		void m_oCaptureBorder_MouseMove(object sender, MouseEventArgs e)
		{
			Point currentPosition = e.GetPosition(m_oCaptureBorder);

			if (e.RightButton == MouseButtonState.Pressed)
			{
				if (AllowRotationAndZoom)
					TrackRotation(currentPosition);
			}
			else if (e.MiddleButton == MouseButtonState.Pressed && AllowRotationAndZoom)
				TrackTranslation(currentPosition);

			m_oPreviousPosition = currentPosition;
		}

		#endregion //Mouse Handling
	}
}
