// Plain stand-in for the Direct3D renderer of the drawing control: no Direct3D device and no compiled shaders
// are to be had here, so Device stays null and the control draws its 3D meshes through its WPF path instead.
// The mesh data types are plain structures; buffers are made by SharpDX itself.
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using SharpDX;
using SDD = SharpDX.Direct3D11;

namespace DorroTo.RenderControl
{
	public class Direct3DUtilitiesCache : IDisposable
	{
		/// <summary>Always null here: no Direct3D device.</summary>
		public SDD.Device Device { get; private set; }

		public byte[] VertexShaderByteCode { get; private set; }

		public byte[] PixelShaderByteCode { get; private set; }

		public static SDD.Buffer CreateBuffer<T>(SDD.Device device, SDD.BindFlags bindFlags, T[] data) where T : struct
		{
			return SDD.Buffer.Create(device, bindFlags, data);
		}

		public static byte[] GetBitmap(SDD.Device device, SDD.Texture2D texture)
		{
			throw new NotSupportedException("Direct3D is not available.");
		}

		public SDD.ShaderResourceView GetShaderResourceFromColor(SDD.Device device, System.Drawing.Color color)
		{
			throw new NotSupportedException("Direct3D is not available.");
		}

		public SDD.ShaderResourceView GetShaderResourceFromFile(SDD.Device device, string path)
		{
			throw new NotSupportedException("Direct3D is not available.");
		}

		public void Dispose()
		{
			Device?.Dispose();
		}
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct Vertex
	{
		public Vector4 Position;
		public Color4 Color;
		public Vector2 TextureCoordinate;
		public Vector3 Normal;

		public Vertex(Vector4 position, Color4 color, Vector2 textureCoordinate, Vector3 normal)
		{
			Position = position;
			Color = color;
			TextureCoordinate = textureCoordinate;
			Normal = normal;
		}
	}

	[StructLayout(LayoutKind.Sequential)]
	public struct TriangleIndex
	{
		public uint A, B, C;

		public TriangleIndex(uint a, uint b, uint c)
		{
			A = a;
			B = b;
			C = c;
		}
	}

	public class Model
	{
		public Model(Vertex[] vertices, TriangleIndex[] triangles, bool isHot)
		{
			Vertices = vertices;
			Triangles = triangles;
			IsHot = isHot;
		}

		public Vertex[] Vertices { get; }
		public TriangleIndex[] Triangles { get; }
		public bool IsHot { get; }
		public SDD.Buffer VertexBuffer { get; set; }
		public SDD.Buffer IndexBuffer { get; set; }
		public SDD.ShaderResourceView ShaderResourceView { get; set; }
	}
}
