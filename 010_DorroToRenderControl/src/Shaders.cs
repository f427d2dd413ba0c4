using SharpDX;
using SharpDX.Direct3D11;

namespace DorroTo.RenderControl
{
	/// <summary>
	/// Represents a vertex shader storage buffer
	/// </summary>
	public struct VertexShaderBuffer
	{
		/// <summary>
		/// The world view projection
		/// </summary>
		public SharpDX.Matrix WorldViewProjection;
	}

	/// <summary>
	/// Represents a pixel shader storage buffer
	/// </summary>
	public struct PixelShaderBuffer
	{
		/// <summary>
		/// The directional light
		/// </summary>
		public DirectionalLight DirectionalLight;
		/// <summary>
		/// The position of the eye
		/// </summary>
		public SharpDX.Vector3 EyePosition;
		/// <summary>
		/// An alpha factor
		/// </summary>
		public float TransparencyFactor;
	}

	/// <summary>
	/// Represents a directional Light
	/// </summary>
	public struct DirectionalLight
	{
		/// <summary>
		/// The ambient light color
		/// </summary>
		public SharpDX.Color4 Ambient;
		/// <summary>
		/// The diffuse light color
		/// </summary>
		public SharpDX.Color4 Diffuse;
		/// <summary>
		/// The direction of the light
		/// </summary>
		public SharpDX.Vector3 Direction;
		/// <summary>
		/// Data adding padding 
		/// </summary>
		public float Pad;
	}

	/// <summary>
	/// Represents a material 
	/// </summary>
	public struct Material
	{
		/// <summary>
		/// Color of the ambient light 
		/// </summary>
		public SharpDX.Color4 Ambient;
		/// <summary>
		/// Color of the diffuse light
		/// </summary>
		public SharpDX.Color4 Diffuse;
	}
}
