/*
 * Managed declarations of the COM IOleCommandTarget interface and its OLECMD and OLECMDTEXT
 * structures, for querying and executing commands on a COM object.
 */
using System;
using System.Runtime.InteropServices;

namespace WeltaRiaEditor.TemplatesLogicCore
{
	public struct OLECMD 
	{
		public uint cmdID;
		public uint cmdf;
	}

	/// <summary>
	/// 212 bytes: three 4-byte fields (12) plus 100 two-byte Unicode characters (200).
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Unicode, Size=12 + 100 * 2)]
	public struct OLECMDTEXT 
	{
		public uint cmdtextf;
		public uint cwActual;
		public uint cwBuf;
		/// <summary>
		/// The first character of an inline, fixed buffer of 100 characters; the struct's Size
		/// reserves the rest.
		/// </summary>
		[MarshalAs(UnmanagedType.U2)]  
		public char rgwz;
	}
		
	[Guid("b722bccb-4e68-101b-a2bc-00aa00404770")]
	[ComImport()]
	[InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
	public interface IOleCommandTarget 
	{		
		/// <summary>
		/// The marshaler sizes prgCmds from cCmds (parameter index 1); method order must match the
		/// COM vtable.
		/// </summary>
		void QueryStatus(
			ref System.Guid pguidCmdGroup,
			uint cCmds, 
			[MarshalAs(UnmanagedType.LPArray, SizeParamIndex=1)]
			OLECMD[] prgCmds,
			ref OLECMDTEXT CmdText);
		void Exec(
			ref Guid pguidCmdGroup,
			uint nCmdId, 
			uint nCmdExecOpt, 
			ref object pvaIn, 
			ref object pvaOut);
	}
}
