/*
 * Copies, moves, renames and deletes files and directories through the Windows shell's
 * SHFileOperation call, with a separate route for long file names through the LongPath classes.
 * Each public method first checks path lengths; when a path is over MAX_PATH and Source is an
 * existing file, LongPathFile does the work directly and the method returns. Otherwise a private
 * Do* helper fills one of two static SHFILEOPSTRUCT fields with the operation code, flags and
 * double-null-terminated paths, then calls the shell. IntPtr.Size picks the struct layout that
 * matches the process bitness. A nonzero shell return code becomes an IOException. The two structs
 * are static and shared by every call, so each helper overwrites the fields it uses, and any field
 * it does not set keeps the value from an earlier call.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Experimental.IO;

namespace FileUtilities
{
	public class FileCopy
	{

		// for LongPath properties / methods: https://github.com/Microsoft/LongPath
		// for Explorer Style File Copy: http://stackoverflow.com/questions/50585/copy-directory-recursively-with-overwrite
		private enum FO_Func : uint
		{
			FOF_ALLOWUNDO			=	0x0040,
			FOF_NOCONFIRMATION		=	0x0010,
			FOF_MULTIDESTFILES		=	0x0001,
			FOF_NOCONFIRMMKDIR		=	0x0200,
			FOF_NO_CONNECTED_ELEMENTS =	0x1000,
			FOF_NOCOPYSECURITYATTRIBS = 0x0800,
			FOF_NORECURSION			=	0x1000,
			FOF_NOERRORUI			=	0x0400,
			FOF_RENAMEONCOLLISION	=	0x0008, 
			FOF_SILENT				=	0x0004,
			FOF_SIMPLEPROGRESS		=	0x0100,
			FOF_WANTMAPPINGHANDLE	=	0x0020,
			FOF_WANTNUKEWARNING		=	0x2000,
			FOF_FILESONLY			=	0x0080,
			FOF_NORECURSEREPARSE	=	0x8000, //	Windows 7 and later	Do not copy the contents of Reparse Points if the source of the copy is a directory tree.
		}

		/// <summary>
		/// Paths longer than this many characters may take the LongPath route; a path of exactly
		/// 258 characters still goes to the shell.
		/// </summary>
		internal const int MAX_PATH = 258;

		/// <summary>
		/// Operation codes written into wFunc to tell SHFileOperation which action to perform.
		/// </summary>
		internal const int FO_MOVE = 1;
		internal const int FO_COPY = 2;
		internal const int FO_DELETE = 3;
		internal const int FO_RENAME = 4;

		/// <summary>
		/// Layout used in a 32-bit process. Pack = 1 places fAnyOperationsAborted directly after
		/// the two-byte fFlags, with no padding between them.
		/// </summary>
		[StructLayout( LayoutKind.Sequential, Pack = 1, CharSet = CharSet.Auto ) ]
		private struct SHFILEOPSTRUCT32BIT
		{
			public IntPtr hwnd;
			[ MarshalAs( UnmanagedType.U4 ) ] public int wFunc;
			[ MarshalAs( UnmanagedType.LPWStr ) ] public string pFrom;
			[ MarshalAs( UnmanagedType.LPWStr ) ] public string pTo;
			public ushort fFlags;

			[ MarshalAs( UnmanagedType.Bool ) ] public bool fAnyOperationsAborted;
			public IntPtr hNameMappings;
			[ MarshalAs( UnmanagedType.LPWStr ) ] public string lpszProgressTitle;
		}

		/// <summary>
		/// Layout used in a 64-bit process. Default alignment pads after fFlags so the following
		/// fields sit on their natural boundaries.
		/// </summary>
		[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto)]
		private struct SHFILEOPSTRUCT64BIT
		{
			public IntPtr hwnd;
			[MarshalAs(UnmanagedType.U4)] public int wFunc;
			[MarshalAs(UnmanagedType.LPWStr)] public string pFrom;
			[MarshalAs(UnmanagedType.LPWStr)] public string pTo;
			public ushort fFlags;

			[MarshalAs(UnmanagedType.Bool)] public bool fAnyOperationsAborted;
			public IntPtr hNameMappings;
			[MarshalAs(UnmanagedType.LPWStr)] public string lpszProgressTitle;
		}

		/// <summary>
		/// Both imports bind the same shell entry point and differ only in the struct they marshal;
		/// the Do* helpers choose one by IntPtr.Size. A return of 0 means success.
		/// </summary>
		[DllImport("shell32.dll", EntryPoint = "SHFileOperation", CharSet = CharSet.Auto, SetLastError = true)]
		static extern int SHFileOperation32Bit([In] ref SHFILEOPSTRUCT32BIT lpFileOp);

		[DllImport("shell32.dll", EntryPoint = "SHFileOperation", CharSet = CharSet.Auto, SetLastError = true)]
		static extern int SHFileOperation64Bit([In] ref SHFILEOPSTRUCT64BIT lpFileOp);

		/// <summary>
		/// FormatMessage flags: have the system allocate the output buffer, leave insert sequences
		/// unexpanded, and look up the system message text for a code.
		/// </summary>
		internal const uint FORMAT_MESSAGE_ALLOCATE_BUFFER = 0x00000100;
		internal const uint FORMAT_MESSAGE_IGNORE_INSERTS  = 0x00000200;
		internal const uint FORMAT_MESSAGE_FROM_SYSTEM     = 0x00001000;

		[DllImport("kernel32.dll")]
		private static extern uint FormatMessage(uint dwFlags, IntPtr lpSource,
			uint dwMessageId, uint dwLanguageId, [Out] StringBuilder lpBuffer,
			uint nSize, IntPtr Arguments);

		[DllImport("Kernel32.dll", SetLastError=true)]
		static extern uint FormatMessage( uint dwFlags, IntPtr lpSource, uint dwMessageId, uint dwLanguageId, ref IntPtr lpBuffer, uint nSize, IntPtr pArguments);

		[DllImport("Kernel32.dll", SetLastError=true)]
		static extern uint FormatMessage( uint dwFlags, IntPtr lpSource, uint dwMessageId, uint dwLanguageId, ref IntPtr lpBuffer, uint nSize, string[] Arguments);

		/// <summary>
		/// Shared scratch structs that the Do* helpers reuse; hwnd and lpszProgressTitle are never
		/// assigned here, so they stay at their default values.
		/// </summary>
		private static SHFILEOPSTRUCT32BIT m_FileCopyStruct32Bit;
		private static SHFILEOPSTRUCT64BIT m_FileCopyStruct64Bit;

		/// <summary>
		/// Fills longPath with up to longPathLength characters; the return value is the length
		/// copied, the size needed if the buffer is too small, or 0 on failure.
		/// </summary>
		[DllImport("kernel32.dll", CharSet=CharSet.Auto)]
		public static extern int GetLongPathName(
			[ MarshalAs(UnmanagedType.LPTStr) ] string path,
			[ MarshalAs( UnmanagedType.LPTStr ) ] StringBuilder longPath,
			int longPathLength);

		[DllImport("kernel32.dll", CharSet=CharSet.Auto)]
		public static extern int GetShortPathName(
			[ MarshalAs(UnmanagedType.LPTStr) ] string path,
			[ MarshalAs(UnmanagedType.LPTStr) ] StringBuilder shortPath,
			int shortPathLength);

		/// <summary>
		/// Recurses into subfolders (FilesAtRootLevelOnly false), and error dialogs follow
		/// DisplayUI.
		/// </summary>
		public static void CopyFiles(string Source, string Target, bool DisplayUI)
		{
			CopyFiles(Source, Target, DisplayUI, false);
		}

		/// <summary>
		/// Error dialogs follow DisplayUI.
		/// </summary>
		public static void CopyFiles(string Source, string Target, bool DisplayUI, bool FilesAtRootLevelOnly)
		{
			CopyFiles(Source, Target, DisplayUI, FilesAtRootLevelOnly, DisplayUI);
		}

		public static void CopyFiles(string Source, string Target, bool DisplayUI, bool FilesAtRootLevelOnly, bool DisplayErrorUI)
		{
			int ReturnCode;

			// The LongPath route runs only when a path is long and Source exists as a file. A
			// 300-character existing file is copied with overwrite on, but a long directory or
			// wildcard source fails Exists and falls through to the shell.
			if (Source.Length > MAX_PATH || Target.Length > MAX_PATH)
			{
				if (LongPathFile.Exists(Source))		//	is this a long path name?
				{
					//	create any parent directories that don't exist
					CreateLongPathForFile(Target);

					LongPathFile.Copy(Source, Target, true);
					return;
				}
			}

			// A nonzero shell code becomes an IOException below that quotes the code and both
			// paths.
			ReturnCode = DoCopyFiles(Source, Target, DisplayUI, FilesAtRootLevelOnly, DisplayErrorUI);

			if(ReturnCode != 0)
			{
				throw new IOException("Error code " + ReturnCode.ToString() + " occurred during the copy from [" + Source + "] to [" + Target + "].  Please ensure that the destination file(s) aren't in use if they exist and that the user running this application has appropriate security.");
			}

		}

		/// <summary>
		/// Error dialogs follow DisplayUI. This method has no long-path branch, so every call goes
		/// through the shell.
		/// </summary>
		public static void CopyDirectory(string Source, string Target, bool DisplayUI, bool Recursive)
		{
			CopyDirectory(Source, Target, DisplayUI, Recursive, DisplayUI);
		}

		public static void CopyDirectory(string Source, string Target, bool DisplayUI, bool Recursive, bool DisplayErrorUI)
		{
			int ReturnCode;

			ReturnCode = DoCopyDirectory(Source, Target, DisplayUI, Recursive, DisplayErrorUI);

			if(ReturnCode != 0)
			{
				throw new IOException("Error code " + ReturnCode.ToString() + " occurred during the copy from [" + Source + "] to [" + Target + "].  Please ensure that the destination file(s) aren't in use if they exist and that the user running this application has appropriate security.");
			}
		}

		public static void MoveFiles(string Source, string Target, bool DisplayUI)
		{
			MoveFiles(Source, Target, DisplayUI, DisplayUI);
		}

		/// <summary>
		/// Unlike CopyFiles, the long-path branch does not create the target's parent directories
		/// before the move.
		/// </summary>
		public static void MoveFiles(string Source, string Target, bool DisplayUI, bool DisplayErrorUI)
		{
			if (Source.Length > MAX_PATH || Target.Length > MAX_PATH)
			{
				if (LongPathFile.Exists(Source))
				{
					LongPathFile.Move(Source, Target);
					return;
				}
			}

			int ReturnCode;

			ReturnCode = DoMoveFiles(Source, Target, DisplayUI, DisplayErrorUI);

			if(ReturnCode != 0)
			{
				throw new IOException("An error occurred during the move from [" + Source + "] to [" + Target + "].  Please ensure that the destination file(s) aren't in use if they exist and that the user running this application has appropriate security.");
			}

		}

		/// <summary>
		/// Rename is carried out as a shell move. Only DisplayUI controls error dialogs, because
		/// the helper takes no separate error flag.
		/// </summary>
		public static void RenameSingleFile(string SourceFile, string TargetFile, bool DisplayUI)
		{
			if (SourceFile.Length > MAX_PATH || TargetFile.Length > MAX_PATH)
			{
				if (LongPathFile.Exists(SourceFile))
				{
					LongPathFile.Move(SourceFile, TargetFile);
					return;
				}
			}

			int ReturnCode;

			ReturnCode = DoRenameSingleFile(SourceFile, TargetFile, DisplayUI);

			if(ReturnCode != 0)
			{
				throw new IOException("An error occurred during the rename.  Please ensure that the destination file(s) aren't in use if they exist and that the user running this application has appropriate security.");
			}
		}

		public static void DeleteFiles(string Source, bool DisplayUI, bool SendToRecycleBin)
		{
			DeleteFiles(Source, DisplayUI, SendToRecycleBin, DisplayUI);
		}

		public static void DeleteFiles(string Source, bool DisplayUI, bool SendToRecycleBin, bool DisplayErrorUI)
		{
			// Only Source is checked, because a delete has no target path.
			if (Source.Length > MAX_PATH)
			{
				if (LongPathFile.Exists(Source))
				{
					LongPathFile.Delete(Source);
					return;
				}
			}

			int ReturnCode;

			ReturnCode = DoDeleteFiles(Source, DisplayUI, SendToRecycleBin, DisplayErrorUI);

			if(ReturnCode != 0)
			{
				throw new IOException("An error occurred during the delete of [" + Source + "].  Please ensure that the user running this application has appropriate security and that the file is not in use.");
			}
		}

		/// <summary>
		/// Builds the copy request and returns the raw shell result for the caller to turn into an
		/// exception.
		/// </summary>
		private static int DoCopyFiles(string Source, string Target, bool DisplayUI, bool FilesAtRootLevelOnly, bool DisplayErrorUI)
		{
			int ReturnCode;

			// A 4-byte pointer means a 32-bit process, which needs the byte-packed layout.
			if (IntPtr.Size == 4)
			{
				m_FileCopyStruct32Bit.wFunc = FO_COPY;
				// Assigning with "=" clears flags left in the shared struct by an earlier call.
				// The base set suppresses overwrite and make-directory prompts and does not copy
				// security attributes.
				m_FileCopyStruct32Bit.fFlags = (ushort) FO_Func.FOF_NOCONFIRMATION | (ushort) FO_Func.FOF_NOCONFIRMMKDIR | (ushort) FO_Func.FOF_NOCOPYSECURITYATTRIBS;

				if(!DisplayErrorUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_NOERRORUI;
				}

				// DisplayUI false also adds NOERRORUI, so error dialogs stay hidden even when
				// DisplayErrorUI is true. For example, (false, true) yields SILENT | NOERRORUI on
				// top of the base flags.
				if(!DisplayUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				// NORECURSION keeps the copy out of subfolders, and FILESONLY limits a wildcard
				// source to files only.
				if(FilesAtRootLevelOnly)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_NORECURSION | (ushort) FO_Func.FOF_FILESONLY;
				}

				// The shell reads pFrom and pTo as a list of null-terminated names that ends with
				// an empty name; the appended "\0\0" supplies that end marker.
				m_FileCopyStruct32Bit.pFrom = Source + "\0\0";
				m_FileCopyStruct32Bit.pTo = Target + "\0\0";

				// Passed by ref because the shell writes results such as fAnyOperationsAborted
				// back into the struct.
				ReturnCode = SHFileOperation32Bit(ref m_FileCopyStruct32Bit);
			}
			else
			{
				m_FileCopyStruct64Bit.wFunc = FO_COPY;
				m_FileCopyStruct64Bit.fFlags = (ushort) FO_Func.FOF_NOCONFIRMATION | (ushort) FO_Func.FOF_NOCONFIRMMKDIR | (ushort) FO_Func.FOF_NOCOPYSECURITYATTRIBS;

				if(!DisplayErrorUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_NOERRORUI;
				}

				if(!DisplayUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				if(FilesAtRootLevelOnly)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_NORECURSION | (ushort) FO_Func.FOF_FILESONLY;
				}

				m_FileCopyStruct64Bit.pFrom = Source + "\0\0";
				m_FileCopyStruct64Bit.pTo = Target + "\0\0";

				ReturnCode = SHFileOperation64Bit(ref m_FileCopyStruct64Bit);
			}

			return ReturnCode;
		}

		/// <summary>
		/// Works the same way as DoCopyFiles, except that the Recursive argument controls recursion
		/// and FILESONLY is never set.
		/// </summary>
		private static int DoCopyDirectory(string Source, string Target, bool DisplayUI, bool Recursive, bool DisplayErrorUI)
		{
			int ReturnCode;

			if (IntPtr.Size == 4)
			{
				m_FileCopyStruct32Bit.wFunc = FO_COPY;
				m_FileCopyStruct32Bit.fFlags = (ushort)FO_Func.FOF_NOCONFIRMATION | (ushort)FO_Func.FOF_NOCONFIRMMKDIR | (ushort)FO_Func.FOF_NOCOPYSECURITYATTRIBS;

				// Without NORECURSION the shell copies the whole tree under Source.
				if(!Recursive)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_NORECURSION;
				}

				if(!DisplayErrorUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_NOERRORUI;
				}

				if(!DisplayUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				m_FileCopyStruct32Bit.pFrom = Source + "\0\0";
				m_FileCopyStruct32Bit.pTo = Target + "\0\0";

				ReturnCode = SHFileOperation32Bit(ref m_FileCopyStruct32Bit);
			}
			else
			{
				m_FileCopyStruct64Bit.wFunc = FO_COPY;
				m_FileCopyStruct64Bit.fFlags = (ushort)FO_Func.FOF_NOCONFIRMATION | (ushort)FO_Func.FOF_NOCONFIRMMKDIR | (ushort)FO_Func.FOF_NOCOPYSECURITYATTRIBS;

				if(!Recursive)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_NORECURSION;
				}

				if(!DisplayErrorUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_NOERRORUI;
				}

				if(!DisplayUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				m_FileCopyStruct64Bit.pFrom = Source + "\0\0";
				m_FileCopyStruct64Bit.pTo = Target + "\0\0";

				ReturnCode = SHFileOperation64Bit(ref m_FileCopyStruct64Bit);
			}

			return ReturnCode;
		}

		/// <summary>
		/// Uses the same flag rules as the copy helpers, but with FO_MOVE, so the source is removed
		/// once it reaches the target.
		/// </summary>
		private static int DoMoveFiles(string Source, string Target, bool DisplayUI, bool DisplayErrorUI)
		{
			int ReturnCode;

			if(IntPtr.Size == 4)
			{
				m_FileCopyStruct32Bit.wFunc = FO_MOVE;
				m_FileCopyStruct32Bit.fFlags = (ushort) FO_Func.FOF_NOCONFIRMATION | (ushort) FO_Func.FOF_NOCONFIRMMKDIR | (ushort) FO_Func.FOF_NOCOPYSECURITYATTRIBS;

				if(!DisplayErrorUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_NOERRORUI;
				}

				if(!DisplayUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				m_FileCopyStruct32Bit.pFrom = Source + "\0\0";
				m_FileCopyStruct32Bit.pTo = Target + "\0\0";

				ReturnCode = SHFileOperation32Bit(ref m_FileCopyStruct32Bit);
			}
			else
			{
				m_FileCopyStruct64Bit.wFunc = FO_MOVE;
				m_FileCopyStruct64Bit.fFlags = (ushort) FO_Func.FOF_NOCONFIRMATION | (ushort) FO_Func.FOF_NOCONFIRMMKDIR | (ushort) FO_Func.FOF_NOCOPYSECURITYATTRIBS;

				if(!DisplayErrorUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_NOERRORUI;
				}

				if(!DisplayUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				m_FileCopyStruct64Bit.pFrom = Source + "\0\0";
				m_FileCopyStruct64Bit.pTo = Target + "\0\0";

				ReturnCode = SHFileOperation64Bit(ref m_FileCopyStruct64Bit);
			}


			return ReturnCode;
		}

		/// <summary>
		/// Uses FO_MOVE rather than FO_RENAME, so a target in another folder moves the file there.
		/// </summary>
		private static int DoRenameSingleFile(string SourceFile, string TargetFile, bool DisplayUI)
		{
			int ReturnCode;

			if(IntPtr.Size == 4)
			{
				m_FileCopyStruct32Bit.wFunc = FO_MOVE;

				m_FileCopyStruct32Bit.fFlags = (ushort) FO_Func.FOF_NOCONFIRMATION | (ushort) FO_Func.FOF_NOCONFIRMMKDIR | (ushort) FO_Func.FOF_NOCOPYSECURITYATTRIBS;

				if(!DisplayUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				m_FileCopyStruct32Bit.pFrom = SourceFile + "\0\0";
				m_FileCopyStruct32Bit.pTo = TargetFile + "\0\0";

				ReturnCode = SHFileOperation32Bit(ref m_FileCopyStruct32Bit);
			}
			else
			{
				m_FileCopyStruct64Bit.wFunc = FO_MOVE;

				m_FileCopyStruct64Bit.fFlags = (ushort) FO_Func.FOF_NOCONFIRMATION | (ushort) FO_Func.FOF_NOCONFIRMMKDIR | (ushort) FO_Func.FOF_NOCOPYSECURITYATTRIBS;

				if(!DisplayUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				m_FileCopyStruct64Bit.pFrom = SourceFile + "\0\0";
				m_FileCopyStruct64Bit.pTo = TargetFile + "\0\0";

				ReturnCode = SHFileOperation64Bit(ref m_FileCopyStruct64Bit);
			}

			return ReturnCode;
		}

		/// <summary>
		/// pTo is not assigned here; the shell delete operation does not read it.
		/// </summary>
		private static int DoDeleteFiles(string Source, bool DisplayUI, bool SendToRecycleBin, bool DisplayErrorUI)
		{
			int ReturnCode;

			if(IntPtr.Size == 4)
			{
				m_FileCopyStruct32Bit.wFunc = FO_DELETE;

				// The base set has no make-directory or security flags, because a delete creates
				// nothing.
				m_FileCopyStruct32Bit.fFlags = (ushort) FO_Func.FOF_NOCONFIRMATION;

				// ALLOWUNDO makes the shell send deleted items to the Recycle Bin; without it they
				// are removed permanently.
				if(SendToRecycleBin)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_ALLOWUNDO;
				}

				if(!DisplayErrorUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_NOERRORUI;
				}

				if(!DisplayUI)
				{
					m_FileCopyStruct32Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				m_FileCopyStruct32Bit.pFrom = Source + "\0\0";

				ReturnCode = SHFileOperation32Bit(ref m_FileCopyStruct32Bit);
			}
			else
			{
				m_FileCopyStruct64Bit.wFunc = FO_DELETE;

				m_FileCopyStruct64Bit.fFlags = (ushort) FO_Func.FOF_NOCONFIRMATION;

				if(SendToRecycleBin)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_ALLOWUNDO;
				}

				if(!DisplayErrorUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_NOERRORUI;
				}

				if(!DisplayUI)
				{
					m_FileCopyStruct64Bit.fFlags |= (ushort) FO_Func.FOF_SILENT | (ushort) FO_Func.FOF_NOERRORUI;
				}

				m_FileCopyStruct64Bit.pFrom = Source + "\0\0";

				ReturnCode = SHFileOperation64Bit(ref m_FileCopyStruct64Bit);
			}

			return ReturnCode;
		}

		/// <summary>
		/// Creates each missing parent folder of filePath one level at a time, so the Target given
		/// to LongPathFile.Copy has an existing folder.
		/// </summary>
		public static void CreateLongPathForFile(string filePath)
		{
			// Keeps everything before the last backslash. A path with no backslash makes
			// LastIndexOf return -1, and Substring then throws ArgumentOutOfRangeException.
			string directories = filePath.Substring(0, filePath.LastIndexOf("\\"));

			var dirs = directories.Split(new [] { '\\' });

			var parentDirectories = string.Empty;
			foreach (var dir in dirs)
			{
				// Example: for "C:\a\b\f.txt" the parts are "C:", "a" and "b". Combining gives
				// "C:", then "C:\a", then "C:\a\b".
				// Empty parts come from the leading "\\" of a network path. They are kept as
				// backslashes so the next part joins as "\\server".
				if (dir.Length == 0)
				{
					parentDirectories += "\\";
					continue;
				}
				parentDirectories = Path.Combine(parentDirectories, dir);
				// Path.Combine("C:", "a") gives the drive-relative "C:a", so a bare drive gets a
				// backslash first and the next step yields "C:\a".
				if (parentDirectories.EndsWith(":"))
				{
					parentDirectories += "\\";
				}
				// Folders that already exist are skipped, so calling this again for the same path
				// causes no error.
				// A bare "\\server" is not a folder and cannot be created, so it is skipped.
				if (!Directory.Exists(parentDirectories) && !(parentDirectories.StartsWith("\\\\") && parentDirectories.IndexOf('\\', 2) < 0))
				{
					// LongPathDirectory creates one level per call, which works for names beyond
					// the length limit of Directory.
					LongPathDirectory.Create(parentDirectories);
				}
			}
		}
	}
}
