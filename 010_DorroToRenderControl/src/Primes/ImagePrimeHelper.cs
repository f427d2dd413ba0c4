/*
 * Finds the folder that images are read from and joins image paths under it.
 */
using System.IO;
using Microsoft.Win32;

namespace DorroTo.RenderControl.Primes;

internal class ImagePrimeHelper
{
	/// <summary>
	/// Returns a given sRootDir unchanged. Otherwise it tries, in order, a folder path stored in
	/// the registry if that directory exists, then a non-empty imageOverRidePath, then an Images
	/// folder under the current directory.
	/// </summary>
	public static string GetRootDir(string imageOverRidePath, string sRootDir)
	{
		if (sRootDir == null)
		{
			string text = "";
			DirectoryInfo directoryInfo = null;
			// Registry errors are swallowed, so the later choices still apply.
			try
			{
				RegistryKey registryKey = Registry.ClassesRoot;
				registryKey = registryKey.OpenSubKey("FENMERO ParadigmPlus");
				if (registryKey != null)
				{
					object value = registryKey.GetValue("Image Folder Location");
					if (value != null)
					{
						text = value.ToString();
						directoryInfo = new DirectoryInfo(text);
					}
				}
			}
			catch
			{
			}
			if (text.Length > 0 && directoryInfo != null && directoryInfo.Exists)
			{
				sRootDir = text;
			}
			else if (imageOverRidePath != null && imageOverRidePath.Length > 0)
			{
				sRootDir = imageOverRidePath;
			}
			else
			{
				sRootDir = Path.Combine(Directory.GetCurrentDirectory(), "Configurators\\PP\\Images");
			}
		}
		return sRootDir;
	}

	/// <summary>
	/// Joins relativePath and fileName first, then prefixes the root. For example, on Windows
	/// "C:\img", "a" and "b.png" give "C:\img\a\b.png". A missing file name gives null.
	/// </summary>
	public static string CombineImagePath(string rootDir, string relativePath, string fileName)
	{
		return CombineImagePath(rootDir, CombineImagePath(relativePath, fileName));
	}

	private static string CombineImagePath(string path, string fileName)
	{
		if (string.IsNullOrEmpty(fileName))
		{
			return null;
		}
		if (string.IsNullOrEmpty(path))
		{
			return fileName;
		}
		// A separator already leading fileName is not doubled.
		if (fileName[0] == Path.DirectorySeparatorChar)
		{
			return path + fileName;
		}
		return path + Path.DirectorySeparatorChar + fileName;
	}
}
