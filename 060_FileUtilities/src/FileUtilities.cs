using System;
using System.Collections.Generic;
using System.IO;
using System.Globalization;
using System.Security;
using System.Security.Principal;
using System.Security.Permissions;
using System.Diagnostics;
using RunShellCommand;
using Microsoft.Win32;

namespace FileUtilities
{
  public static class FileUtilities
  {

      public const string DIRECTORY_NOT_FOUND_ON_FTP_SERVER = "Directory not found on ftp server";

      /// <summary>
      /// Creates the file and directory lists in recursive fashion
      /// </summary>
      /// <param name="DirectoryToSearch"></param>
      /// <param name="FilePattern"></param>
      /// <param name="DirectoryArray"></param>
      /// <param name="FileList"></param>
      public static void CreateFileList(string DirectoryToSearch,
                string[] FilePattern, ref List<string> DirectoryArray,
                ref List<string> FileList)
      {
        string sDirWeAreSearching = string.Empty;
        if (DirectoryToSearch.Length > 0)
        {
           sDirWeAreSearching = DirectoryToSearch;
        }
        else
        {
           sDirWeAreSearching = Directory.GetCurrentDirectory();
        }

        try
        {
          // The file list the caller passes in is replaced, but DirectoryArray is appended to and
          // used as the work queue, so it should come in empty.
          FileList = new List<string>();
          foreach (string extension in FilePattern)
          {
            string[] files = Directory.GetFiles(sDirWeAreSearching, extension);
            foreach (string file in files)
            {
              FileList.Add(file);
           }
          }

          string[] directories = Directory.GetDirectories(sDirWeAreSearching);
          for (int idx = 0; idx < directories.Length; idx++)
          {
             DirectoryArray.Add(directories[idx]);
          }

          // Each IterateDirectories call removes the folder it was handed and appends that
          // folder's subfolders, so this loop drains the list breadth-first; a folder that cannot
          // be read is still removed by the catch there, so the loop ends.
          while (DirectoryArray.Count > 0)
          {
             System.Collections.IEnumerator myEnumerator = DirectoryArray.GetEnumerator();
             myEnumerator.Reset();
             myEnumerator.MoveNext();
             IterateDirectories((string)myEnumerator.Current, FilePattern, ref DirectoryArray, ref FileList);
          }
        }
        catch (Exception)
        {
        }
      }

      private static void IterateDirectories(string DirectoryToSearch, string[] FilePattern,
                                             ref List<string> DirectoryArray, ref List<string> FileList)
      {
        try
        {
          List<string> DivedUpFileList = new List<string>();

          foreach (string extension in FilePattern)
          {
             string[] files = Directory.GetFiles(DirectoryToSearch, extension);
             foreach (string file in files)
             {
              DivedUpFileList.Add(file);
             }
          }

          string[] directories = Directory.GetDirectories(DirectoryToSearch);

          // The folder is removed before its children are added; if it were left in, the caller
          // would pick it up again and loop forever.
          DirectoryArray.Remove(DirectoryToSearch);
          int idx = 0;
          int idx2 = 0;

          idx = 0;
          for (; idx < directories.Length; idx++)
          {
            try
            {
               DirectoryArray.Add(directories[idx]);
            }
            catch
            {
            }
          }

          idx2 = 0;
          for (; idx2 < DivedUpFileList.Count; idx2++)
          {
            try
            {
              FileList.Add(DivedUpFileList[idx2]);
            }
            catch
            {
            }
          }
        }
        catch (Exception)
        {
          // remove any directories we can't read from the array
          DirectoryArray.Remove(DirectoryToSearch);
        }
      }
      
      

      /// <summary>
      /// Zips up a directory or a file in WinZip.
      /// </summary>
      /// <param name="ZipFileName">
      /// Zip file you want the compressed data to be placed in.
      /// </param>
      /// <param name="DirectoryOrFileToZip">
      /// directory that contains the files to zip, or file list as:
      /// @C:\Path\FileList.txt.
      /// </param>
      /// <param name="FinalZipLocation">
      /// directory location you want the zip file to be placed in.
      /// </param>
      /// <param name="WinZipPath">
      /// Location of Winzip on your machine. Can be detected with FindWinZipPath() method.
      /// (Windows Registry Found)
      /// </param>
      /// <param name="IncludeFolderPath">
      /// This should be set to <c>false</c> if you don't want your zip file to include the
      /// full file path.  Otherwise, it will be set to the full path, starting from the 
      /// original directory specified.
      /// </param>
      /// <param name="Recursive">
      /// This should be set to <c>true</c> if you wish to zip up subdirectories.
      /// </param>
      /// <remarks>
      /// To verify your WinZip options available go to this url:
      /// http://www.winzip.com/cl_use.htm
      /// </remarks>
      public static void CreateZipFile(string ZipFileName, string DirectoryOrFileToZip,
                                 string FinalZipLocation, string WinZipPath,
                                 bool IncludeFolderPath, bool Recursive)
      {
        RunShellCommand.RunShellCommand zipProcess = new RunShellCommand.RunShellCommand();
        string WinZipProgramPath = WinZipPath;
        if (WinZipProgramPath == null || WinZipProgramPath.Length == 0)
        {
          // check in the registry for winzip path.
          WinZipProgramPath = FindWinZip32Path();
        }
        // if the destination directory doesn't exist create it
        DirectoryInfo di = new DirectoryInfo(FinalZipLocation);
        if (!di.Exists)
        {
          di.Create();
        }


        // A leading "@" means the argument names a text file listing what to zip, so existence is
        // checked on the path without the "@".
        bool fileList = DirectoryOrFileToZip.StartsWith("@");
        if (!fileList)
        {

          di = new DirectoryInfo(DirectoryOrFileToZip);

          FileInfo[] files = di.GetFiles("*.*");
          DirectoryInfo[] directories = di.GetDirectories();

          // if there are no directories and no files, blow up!
          if (files.Length == 0 && directories.Length == 0)
          {
           Console.WriteLine("There is nothing to zip up!");
           throw new ApplicationException("There is nothing to zip up for " + DirectoryOrFileToZip);
          }
        }
        else
        {
           if (!File.Exists(DirectoryOrFileToZip.Substring(1)))
           {
             Console.WriteLine("Used the @File.txt option for zipping, but " + DirectoryOrFileToZip + " does not exist.");
              throw new ApplicationException("Used the @File.txt option for zipping, but " + DirectoryOrFileToZip + " does not exist.");
           }
        }

        string winZipArguments = string.Empty;
        string logFilePath = string.Empty;
        string folderPath = string.Empty;
        string recursiveOption = string.Empty;
        // build the zip up options

        if (IncludeFolderPath)
        {
          folderPath = "-p ";
        }

        if (Recursive)
        {
          recursiveOption = "-r ";
        }

        if (fileList)
        {
          winZipArguments = " -min -a " + folderPath + recursiveOption + "\"" + ZipFileName + "\"" +
                            " " + DirectoryOrFileToZip;
          
          AppendToZipLog(": File List - sArguments: " + winZipArguments,
                         "FinalZipLocation: " + FinalZipLocation);
        }
        else
        {
           // The folder and a trailing "*" are quoted together so WinZip takes every entry in the
           // folder even when the path has spaces; the folder should end with a separator for the
           // wildcard to land inside it.
           winZipArguments = " -min -a " + folderPath + recursiveOption + "\"" + ZipFileName + "\"" +
                             " \"" + DirectoryOrFileToZip + "*\" ";

          AppendToZipLog(": Directory - sArguments: " + winZipArguments,
                         "\tFinalZipLocation: " + FinalZipLocation);
        }

        if (WinZipProgramPath == null || WinZipProgramPath.Length == 0)
        {
           throw new ApplicationException("You must install WinZip in order to use this program.");
        }
             // Zip up the directory
        try
        {
          // WinZip runs with FinalZipLocation as its working folder, so a relative ZipFileName is
          // created there; the last argument is the timeout passed to Run, 1800000 milliseconds
          // being 30 minutes.
          Console.WriteLine(zipProcess.Run(WinZipProgramPath, winZipArguments, "", FinalZipLocation, 1800000));
        }
        catch (Exception up)
        {
               AppendToZipLog(": error: " + up.Message, up.ToString());
               
             throw new ApplicationException(up.Message, up);
        }
      }

      /// <summary>
      /// Appends a time-stamped entry of two lines and a blank line to the zip log. A log that
      /// cannot be written is skipped.
      /// </summary>
      private static void AppendToZipLog(string FirstLine, string SecondLine)
      {
        try
        {
          using (TextWriter tw = File.AppendText(@"C:\Build\Utilities\FileUtilities.log"))
          {
            tw.Write(DateTime.Now.ToString());
            tw.WriteLine(FirstLine);
            tw.WriteLine(SecondLine);
            tw.WriteLine();
          }
        }
        catch (IOException)
        {
        }
      }

    /// <summary>
    /// Method for adding additional files to a zip file
    /// </summary>
    /// <param name="ZipFilePath">Full path to the Zip File</param>
    /// <param name="FolderToAddPath">Folder that holds the files you want to include in the zip</param>
    /// <param name="WinZipPath">Location of Winzip on your machine</param>
       public static void AddFilesToZipFile(string ZipFilePath, string FolderToAddPath,
                                 string WinZipPath)
      {
        RunShellCommand.RunShellCommand zipProcess = new RunShellCommand.RunShellCommand();
        string winZipProgramPath = WinZipPath;
        if (winZipProgramPath == null || winZipProgramPath.Length == 0)
        {
          // check in the registry for winzip path.
          winZipProgramPath = FindWinZip32Path();
        }

        if (Directory.Exists(FolderToAddPath) == false)
        {
           Console.WriteLine("File to zip doesn't exist!!");
           throw new ApplicationException("Folder: " + FolderToAddPath + "doesn't exist to add to zip");
        }
           
        string winZipArguments = string.Empty;
        string logFilePath = string.Empty;
        string folderPath = string.Empty;

           // -min = minimized, -a add, -r recurse the directories
            winZipArguments = " -min -a -r \"" + ZipFilePath + "\" \"*\" ";

        if (winZipProgramPath == null || winZipProgramPath.Length == 0)
        {
           throw new ApplicationException("You must install WinZip in order to use this program.");
        }
             // Zip up the directory
        try
        {
          Console.WriteLine(zipProcess.Run(winZipProgramPath, winZipArguments, "", FolderToAddPath,
              1800000));
        }
        catch (Exception up)
        {
             Console.WriteLine(up.ToString());
             throw new ApplicationException(up.Message, up);
        }

      }
      


    /// <summary>
    /// Extracts a directory from a file to a folder on your pc.
    /// </summary>
    /// <param name="ZipFileName">Full path to the Zip File</param>
    /// <param name="Directory">Folder that holds the files you want to be unzipped</param>
    /// <param name="WinZipPath">Location of Winzip on your machine</param>
      public static void ExtractZipFile(string ZipFileName, string Directory,
                                 string WinZipPath)
      {

         if(File.Exists(ZipFileName) == false)
         {
            throw new ApplicationException("The zip file " + ZipFileName + " does not exist.");
         }
         // if the directory doesn't exist create it
         DirectoryInfo di = new DirectoryInfo(Directory);

         if(!di.Exists)
         {
           di.Create();
         }

         string winZipProgramPath = WinZipPath;
         if(winZipProgramPath == null || winZipProgramPath.Length == 0)
         {
           // check in the registry for winzip path.
            winZipProgramPath = FindWinZip32Path();
         }
         if (winZipProgramPath == null || winZipProgramPath.Length == 0)
         {
            throw new ApplicationException(
               "You must install WinZip in order to use this program.");
         }

         RunShellCommand.RunShellCommand zipProcess = new RunShellCommand.RunShellCommand();
         string winZipArguments = string.Empty;
         string folderPath = string.Empty;

         // -min = minimized, -e extract, -o overwrite existing files.
         winZipArguments = " -min -e -o \"" + ZipFileName + "\" \"" + Directory + "\"";

         try
         {
           Console.WriteLine(zipProcess.Run(winZipProgramPath, winZipArguments, "", Directory,
               1800000));
         }
         catch (Exception up)
         {
               Console.WriteLine(up.ToString());
               throw new ApplicationException(up.Message, up);
         }
      }

      /// <summary>
      /// Looks for Winzip 32 exe in local machine.  First by looking in registry (if winzip
      /// installed and add to path).  Then by looking at the root of the drive to find it.
      /// </summary>
      /// <returns>
      /// full path as indicated by the windows registry, nothing if it doesn't exist.
      /// </returns>
      public static string FindWinZip32Path()
      {
          string sEntry = String.Empty;
          string sReturnPath = String.Empty;
          string sTemp = String.Empty;
          RegistryKey rk = Registry.LocalMachine;
          // check the 64 bit key first, if that doesn't exist, fall back to the 32 bit key.
          for (int i = 0; i <= 1; i++)
          {
            if (String.IsNullOrEmpty(sReturnPath))
            {
              try
              {
                if (i == 0)
                {
                  sEntry = @"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\WINZIP64.EXE";
                  rk = Registry.LocalMachine.OpenSubKey(sEntry);
                  sTemp = (string)rk.GetValue("");
                  if (!string.IsNullOrEmpty(sTemp) && File.Exists(sTemp))
                  {
                    sReturnPath = sTemp;
                  }
                }
                else
                {
                  sEntry = @"SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\WINZIP32.EXE";
                  rk = Registry.LocalMachine.OpenSubKey(sEntry);
                  sTemp = (string)rk.GetValue("");
                  if (!string.IsNullOrEmpty(sTemp) && File.Exists(sTemp))
                  {
                    sReturnPath = sTemp;
                  }
                }
              }
              catch
              {
                // continue through the for and test the 32 bit key.
              }
            }
          }
          if (string.IsNullOrEmpty(sReturnPath))
          {
            // if that doesn't work, keep looking in the classes root registry
            rk = Registry.ClassesRoot;
            try
            {
              rk = rk.OpenSubKey(@"Applications\WINZIP32.EXE\Shell\Open\Command");

              sTemp = (string)rk.GetValue("");
              // parse the path out to be what we want; a quoted path is taken from between its quotes.
              if (sTemp.StartsWith("\""))
              {
                sReturnPath = sTemp.Substring(1, sTemp.IndexOf("\"", 1) - 1);
              }
              else
              {
                sReturnPath = sTemp.Substring(0, sTemp.IndexOf("\"") - 1);
              }
            }
            catch
            {
              // continue through the next path of trying to find it.
            }
          }

          if (sReturnPath != null && sReturnPath.Length > 0)
          {
            return sReturnPath;
          }

          List<string> FileList = new List<string>();
          List<string> DirectoryArray = new List<string>();
          // search on the local drive for WinZip (for WindowsCE)
          string[] filePattern = { "winzip32.exe", "WinZip64.exe"};
          // As a last resort the whole current drive is searched for either exe name, which can
          // take a long time on a large drive.
          CreateFileList(Directory.GetDirectoryRoot(Directory.GetCurrentDirectory()),
                         filePattern, ref DirectoryArray, ref FileList);

          if (FileList != null && FileList.Count > 0)
          {
            sReturnPath = FileList[0];
          }

          return sReturnPath;
      }

     
     
      /// <summary>
      /// Copies the contents of a directory, including subdirectories, to another directory.
      /// </summary>
      /// <param name="SourceDirectory"></param>
      /// <param name="DestinationDirectory"></param>
      public static void CopyDirectory(string SourceDirectory, string DestinationDirectory)
      {
         string destFileName = string.Empty;

         // A trailing separator is added so that a file name can be appended directly when
         // building each destination path.
         if (DestinationDirectory[DestinationDirectory.Length - 1] != Path.DirectorySeparatorChar)
         {
           DestinationDirectory += Path.DirectorySeparatorChar;
         }

         if (!Directory.Exists(DestinationDirectory)) 
         {
            Directory.CreateDirectory(DestinationDirectory);
         }

         string[] fileSystemEntries = 
            Directory.GetFileSystemEntries(SourceDirectory);

         foreach (string fso in fileSystemEntries)
         {
           destFileName = DestinationDirectory + Path.GetFileName(fso);

           if (Directory.Exists(fso))
           {
               // this is a directory so copy its contents
               // with a recursive call to our CopyDirectory method
              CopyDirectory(fso, destFileName);
           }
           else
           {
             // clear the attributes of an existing destination file
             // so that it can be overwritten
              if (File.Exists(destFileName))
              {
                // An existing read-only destination would make File.Copy throw even with overwrite
                // set, so its attributes are reset first.
                File.SetAttributes(destFileName,FileAttributes.Normal);
              }

              File.Copy(fso,destFileName, true);
           }
         }
      }

      /// <summary>
      /// Recursive function that will iterate a directory and delete all files
      /// then if DeleteDirectory is set to true, will delete itself.
      /// </summary>
      /// <param name="DirectoryPath"></param>
      /// <param name="DeleteDirectory"></param>
      public static void DeleteFilesInDirectory(string DirectoryPath, bool DeleteDirectory)
      {


         if (DirectoryPath[DirectoryPath.Length - 1] != Path.DirectorySeparatorChar)
         {
           DirectoryPath += Path.DirectorySeparatorChar;
         }

         if (!Directory.Exists(DirectoryPath))
         {
            return;
         }

         string[] fileSystemEntries = Directory.GetFileSystemEntries(DirectoryPath);

         foreach (string fso in fileSystemEntries)
         {

           if (Directory.Exists(fso))
           {
               // this is a directory, so recurse that directory
              DeleteFilesInDirectory(fso, true);
           }
           else
           {
              // Read-only files cannot be deleted, so the flag is cleared first.
              File.SetAttributes(fso, FileAttributes.Normal);
              File.Delete(fso);
           }
         }

         if (DeleteDirectory)
         {
           // Every file has already been deleted, so the recursive delete only removes the empty
           // folder tree left behind.
           Directory.Delete(DirectoryPath, true);
         }
      }

      /// <summary>
      /// Uploads a file to an FTP Server
      /// </summary>
      /// <param name="RemoteHost">
      /// Location of server (i.e. "203.0.113.2")
      /// </param>
      /// <param name="UserName">
      /// UserName to logon to server if necessary
      /// </param>
      /// <param name="Password">
      /// Password to login to server if necessary.
      /// </param>
      /// <param name="RemoteDirectoryName">
      /// remote server directory (mydir/)
      /// </param>
      /// <param name="LocalFileToUpload">
      /// local file you want to upload (C:\build\start.txt
      /// </param>
      public static void UploadFileToFTPServer(string RemoteHost, string UserName,
                                                string Password, 
                                                string RemoteDirectoryName,
                                               string LocalFileToUpload, bool IsBinaryFile)
      {
        try
        {
        FileTransferProtocol upLoadFTP = new FileTransferProtocol();
        upLoadFTP.DebugMode = false;
        upLoadFTP.RemoteHost = RemoteHost;
        upLoadFTP.RemoteUser = UserName;
        upLoadFTP.RemotePassword = Password;


        upLoadFTP.Login();

        upLoadFTP.ChangeDirectory(RemoteDirectoryName);
        upLoadFTP.BinaryMode = IsBinaryFile;
        upLoadFTP.UploadFile(LocalFileToUpload);
        // close the connection.
        upLoadFTP.CloseConnection();
        // get rid of the log file that was created.
        upLoadFTP.DeleteLoggingFile();
        }
        catch(Exception fe)
        {
          Console.WriteLine(fe.ToString());
          throw;
        }
      }

      /// <summary>
      /// Uploads a folder to an FTP Server
      /// </summary>
      /// <param name="RemoteHost">
      /// Location of server (i.e. "203.0.113.2")
      /// </param>
      /// <param name="UserName">
      /// UserName to logon to server if necessary
      /// </param>
      /// <param name="Password">
      /// Password to login to server if necessary.
      /// </param>
      /// <param name="RemoteDirectoryName">
      /// remote server directory (i.e. "mydir/")
      /// </param>
      /// <param name="LocalDirectoryToUpload">
      /// Local Directory you want to upload (i.e. "c:\build\temp\")
      /// </param>
      public static void UploadDirectoryToFTPServer(string RemoteHost, string UserName,
                                                    string Password,
                                                    string RemoteDirectoryName,
                                                    string LocalDirectoryToUpload)
      {
        try
        {
        FileTransferProtocol upLoadFTP = new FileTransferProtocol();
        upLoadFTP.DebugMode = false;
        upLoadFTP.RemoteHost = RemoteHost;
        upLoadFTP.RemoteUser = UserName;
        upLoadFTP.RemotePassword = Password;


        upLoadFTP.Login();

        UploadAllFilesInDirectory(upLoadFTP, RemoteDirectoryName, LocalDirectoryToUpload);


        // close the connection.
        upLoadFTP.CloseConnection();
        // get rid of the log file that was created.
        upLoadFTP.DeleteLoggingFile();
        }
        catch(Exception fe)
        {
          Console.WriteLine(fe.ToString());
          throw;
        }
      }
      

      private static void UploadAllFilesInDirectory(FileTransferProtocol ftp, string RemoteDirectoryName, 
                                                    string LocalDirectoryToUpload)
      {

          try
          {
             // The folder may already exist on the server, so a failure to create it is ignored;
             // the change of directory that follows throws if it still cannot be reached.
             ftp.CreateDirectory(RemoteDirectoryName);   
          }
          catch
          {
          }

          ftp.ChangeDirectory(RemoteDirectoryName);


         // create subdirectories
         string[] directories = Directory.GetDirectories(LocalDirectoryToUpload);
         foreach (string directory in directories)
         {
           DirectoryInfo d = new DirectoryInfo(directory);
           // Each subfolder is created and entered relative to the current remote folder, then
           // left with ".." so that sibling folders start from the parent again.
           UploadAllFilesInDirectory(ftp, "./" + d.Name, 
                                     d.FullName);  
           ftp.ChangeDirectory("..");                       
         }        
         

         // loop through the files in our directory
         string[] files = Directory.GetFiles(LocalDirectoryToUpload, "*.*");

         bool isBinary = false;
         foreach(string file in files)
         {
            isBinary = IsFileBinary(file);
            ftp.BinaryMode = isBinary;
            ftp.UploadFile(file);
         }
      }

      /// <summary>
      /// This method downloads all files in a remote directory to a local directory using FTP.
      /// </summary>
      /// <param name="RemoteHost">Remote Server Host (IE: 203.0.113.88)</param>
      /// <param name="UserName">Remote Server User Name (If Necessary)</param>
      /// <param name="Password">Remote Server Password (If Necessary)</param>
      /// <param name="RemoteDirectoryName">Remote Server directory to view</param>
      /// <param name="LocalDirectoryName">Local Storage Director for directories</param>
      public static void DownloadFilesFromDirectoryOnFTPServer(string RemoteHost, string UserName,
                                                           string Password, string RemoteDirectoryName, 
                                                               string LocalDirectoryName)
      {

        DirectoryInfo di = new DirectoryInfo(LocalDirectoryName);

        if (!di.Exists)
        {
           di.Create();
        }

        FileTransferProtocol upLoadFTP = new FileTransferProtocol();
        upLoadFTP.DebugMode = false;
        upLoadFTP.RemoteHost = RemoteHost;
        upLoadFTP.RemoteUser = UserName;
        upLoadFTP.RemotePassword = Password;


        upLoadFTP.Login();

        upLoadFTP.ChangeDirectory(RemoteDirectoryName);

        // get all of the files from the remote directory.
        List<string>  fileList = upLoadFTP.GetFileList("*.*");

        bool isBinary = false;
        string fileNameTrimmed = "";
        foreach(string file in fileList)
        {
           isBinary = IsFileBinary(file);
           fileNameTrimmed = file.Trim();
           string localFilePath = LocalDirectoryName + "\\" +  fileNameTrimmed;
           // A remote name holding "..\" or a rooted path could resolve outside the local folder,
           // so such entries are skipped instead of downloaded.
           if (!IsPathInsideDirectory(LocalDirectoryName, localFilePath))
           {
             continue;
           }
           upLoadFTP.BinaryMode = isBinary;
           upLoadFTP.DownloadFile(file, localFilePath);
           
        }

        upLoadFTP.CloseConnection();


       }

      /// <summary>
      /// This method downloads all files in a remote directory to a local directory using FTP.
      /// </summary>
      /// <param name="RemoteHost">Remote Server Host (IE: 203.0.113.88)</param>
      /// <param name="UserName">Remote Server User Name (If Necessary)</param>
      /// <param name="Password">Remote Server Password (If Necessary)</param>
      /// <param name="RemoteDirectoryName">Remote Server directory to view</param>
      /// <param name="LocalDirectoryName">Local Storage Director for directories</param>
      public static void DownloadFilesFromDirectoryOnFTPServer(string RemoteHost, string UserName,
                                                           string Password, string RemoteDirectoryName, 
                                                               string LocalDirectoryName, FileTransferProtocol oFTP)
      {

        DirectoryInfo di = new DirectoryInfo(LocalDirectoryName);

        if (!di.Exists)
        {
           di.Create();
        }
        FileTransferProtocol upLoadFTP = null;
        // A passed-in connection that is already logged in is reused as is and the credentials are
        // ignored; it is closed at the end either way.
        if (oFTP != null)
        {
          upLoadFTP = oFTP;
        }
        else
        {
          upLoadFTP = new FileTransferProtocol();
        }
        upLoadFTP.DebugMode = false;
        if (upLoadFTP.IsLoggedIn == false)
        {
           upLoadFTP.RemoteHost = RemoteHost;
           upLoadFTP.RemoteUser = UserName;
           upLoadFTP.RemotePassword = Password;
           upLoadFTP.Login();
        }

        upLoadFTP.ChangeDirectory(RemoteDirectoryName);

        // get all of the files from the remote directory.
        List<string>  fileList = upLoadFTP.GetFileList("*.*");

        bool isBinary = false;
        string fileNameTrimmed = "";
        foreach(string file in fileList)
        {
           isBinary = IsFileBinary(file);
           fileNameTrimmed = file.Trim();
           string localFilePath = LocalDirectoryName + "\\" +  fileNameTrimmed;
           if (!IsPathInsideDirectory(LocalDirectoryName, localFilePath))
           {
             continue;
           }
           upLoadFTP.BinaryMode = isBinary;
           upLoadFTP.DownloadFile(file, localFilePath);
           
        }

        upLoadFTP.CloseConnection();


       }


      /// <summary>
      /// This method downloads a file from the remote location desired.  The FTP method
      /// used is chosen by FTPType: Windows FTP, passive FTP or secure FTP.
      /// </summary>
      /// <param name="RemoteHost">Remote FTP site you are connecting to (i.e. 203.0.113.66 or ftp.example such)</param>
      /// <param name="UserName">UserName at Remote FTP site</param>
      /// <param name="Password">Password at Remote FTP site</param>
      /// <param name="ProxyHost">Host for Proxy Information (i.e. 203.0.113.73)</param>
      /// <param name="ProxyPort">Port for Proxy information (i.e. 1080)</param>
      /// <param name="ProxyUser">UserName for Proxy Information (i.e. MyUserName)</param>
      /// <param name="ProxyPass">Password for Proxy Information (i.e. MyProxyPassword)</param>
      /// <param name="RemoteDirectoryName">Remote FTP Site Directory, should end in a "/"</param>
      /// <param name="RemoteFileName">Remote Script Name (i.e. MyBuildScript.xml)</param>
      /// <param name="LocalDirectoryName">Local Directory to place script, should end in a "\"</param>
      public static void DownloadFileFromFTPServer(string RemoteHost, string UserName,
                                                               string Password, 
                                                               string ProxyHost, string ProxyPort, 
                                                               string ProxyUser, string ProxyPass,
                                                               string RemoteDirectoryName, string RemoteFileName,
                                                               string LocalDirectoryName, FTPTypes FTPType,
                                                               bool UseDebugMode, int SocketReceiveTimeOut,
                                                               int SocketSendTimeOut, bool VerifyFileSize)
      {

        DirectoryInfo di = new DirectoryInfo(LocalDirectoryName);

        if (!di.Exists)
        {
           di.Create();
        }

        string sFtpReturnResult = string.Empty;

        switch(FTPType)
        {

          case FTPTypes.WindowsFTP:
            WindowsFTP winFTP = new WindowsFTP(RemoteHost, UserName, Password);
            winFTP.UseDebugMode = UseDebugMode;

            // disable passive mode to secure ftp (FORCE IIS)
            winFTP.PassiveMode = false;
            sFtpReturnResult = winFTP.DownloadFile(RemoteDirectoryName, LocalDirectoryName,
                                                  RemoteFileName, RemoteFileName, 
                                                      VerifyFileSize);


            if (sFtpReturnResult.Equals(string.Empty) == false)
            {
              throw new IOException("Unable to download the file " +
                                      (RemoteDirectoryName.EndsWith("\\") ? RemoteDirectoryName :
                                                              RemoteDirectoryName + "\\" ) + RemoteFileName +
                                     Environment.NewLine + "Message: " + sFtpReturnResult);
            }
          break;

          case FTPTypes.PassiveMode:
        
            FileTransferProtocol ftp = new FileTransferProtocol();
            ftp.DebugMode = false;
            ftp.IsLogging = UseDebugMode;
            ftp.RemoteHost = RemoteHost;
            ftp.RemoteUser = UserName;
            ftp.RemotePassword = Password;
            ftp.MessageReceiveTimeoutSeconds = SocketReceiveTimeOut;
            ftp.MessageSendTimeoutSeconds = SocketSendTimeOut;

            ftp.Login();
            ftp.ChangeDirectory(RemoteDirectoryName);
            string localFile = "";
            bool isBinary = true;

            // These extension checks are case-sensitive and a shorter list than IsFileBinary, so
            // for example ".htm" or ".JS" is fetched in binary mode here.
            if(RemoteFileName.EndsWith(".txt") ||
               RemoteFileName.EndsWith(".config") ||
               RemoteFileName.EndsWith(".EXT") ||
               RemoteFileName.EndsWith(".xml") ||
               RemoteFileName.EndsWith(".html") ||
               RemoteFileName.EndsWith(".cs") ||
               RemoteFileName.EndsWith(".java") ||
               RemoteFileName.EndsWith(".vbs") ||
               RemoteFileName.EndsWith(".xsl") )   
            {
              isBinary = false;
            }
            
            ftp.BinaryMode = isBinary;
            localFile = LocalDirectoryName + "\\" + RemoteFileName.Trim();
            ftp.DownloadFile(RemoteFileName, localFile, false, VerifyFileSize);
           // logoff
            ftp.CloseConnection();
          break;

          case FTPTypes.SecureFTP:
            SecureFTP secFTP;
            // The SOCKS5 proxy is used only when both host and port are given; user and password
            // may be empty.
            if (!string.IsNullOrEmpty(ProxyHost) && !string.IsNullOrEmpty(ProxyPort))
            {
              secFTP = new SecureFTP(RemoteHost, UserName, Password,
                                                  SecureFTP.ProxyType.Socks5, ProxyHost, ProxyPort,
                                                                  ProxyUser, ProxyPass);
            }
            else
            {
              secFTP = new SecureFTP(RemoteHost, UserName, Password);
            }

            // The using block disposes the secure connection even when the download result leads
            // to the IOException.
            using (secFTP)
            {
              sFtpReturnResult = secFTP.DownloadFile(RemoteDirectoryName, LocalDirectoryName,
                                                            RemoteFileName, RemoteFileName, 
                                                                VerifyFileSize, true);
                if (sFtpReturnResult.Equals(string.Empty) == false)
                {
                    throw new IOException("Unable to download the file " +
                                    (RemoteDirectoryName.EndsWith("\\") ? RemoteDirectoryName :
                                                            RemoteDirectoryName + "\\" ) + RemoteFileName +
                                     Environment.NewLine + "Message: " + sFtpReturnResult);
                }
            }
          break;

          default:
          break;

          }
      }

      /// <summary>
      /// This method downloads a file from the remote location desired without a proxy.
      /// The FTP method used is chosen by FTPType.
      /// </summary>
      /// <param name="RemoteHost">Remote FTP site you are connecting to (i.e. 203.0.113.66 or ftp.example such)</param>
      /// <param name="UserName">UserName at Remote FTP site</param>
      /// <param name="Password">Password at Remote FTP site</param>
      /// <param name="RemoteDirectoryName">Remote FTP Site Directory, should end in a "/"</param>
      /// <param name="RemoteFileName">Remote Script Name (i.e. MyBuildScript.xml)</param>
      /// <param name="LocalDirectoryName">Local Directory to place script, should end in a "\"</param>
      public static void DownloadFileFromFTPServer(string RemoteHost, string UserName,
                                                               string Password, string RemoteDirectoryName, 
                                                               string RemoteFileName,
                                                               string LocalDirectoryName, FTPTypes FTPType, bool UseDebugMode,
                                                               int SocketReceiveTimeOut, 
                                                               int SocketSendTimeOut, bool VerifyFileSize)
      {
                    DownloadFileFromFTPServer(RemoteHost, UserName, Password, null, null, 
                                              null, null, RemoteDirectoryName, RemoteFileName, 
                                              LocalDirectoryName, FTPType, UseDebugMode, SocketReceiveTimeOut,  SocketSendTimeOut, VerifyFileSize);        
      }

      private static bool IsPathInsideDirectory(string BaseDirectory, string CandidatePath)
      {
        // A separator is put back on the end so that a sibling folder such as "C:\outX" does not
        // pass as inside "C:\out"; the compare ignores case to match Windows paths.
        string basePath = Path.GetFullPath(BaseDirectory).TrimEnd(Path.DirectorySeparatorChar,
                              Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
        string fullPath = Path.GetFullPath(CandidatePath);
        return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase);
      }

      /// <summary>
      /// Returns false only for the known text extensions, in any case; every other name, including
      /// one with no extension, counts as binary.
      /// </summary>
      public static bool IsFileBinary(string FileName)
      {
        FileName = FileName.ToLower();
        if(FileName.EndsWith(".txt") ||
           FileName.EndsWith(".config") ||
           FileName.EndsWith(".ext") ||
           FileName.EndsWith(".xml") ||
           FileName.EndsWith(".html") ||
           FileName.EndsWith(".cs") ||
           FileName.EndsWith(".java") ||
           FileName.EndsWith(".vbs") ||
           FileName.EndsWith(".xsl") ||
           FileName.EndsWith(".htm")  ||
           FileName.EndsWith(".shtml")  ||
           FileName.EndsWith(".php")  ||
           FileName.EndsWith(".pl")  ||
           FileName.EndsWith(".sql")  ||
           FileName.EndsWith(".cgi")  ||
           FileName.EndsWith(".js")  ||
           FileName.EndsWith(".cnf")  ||
           FileName.EndsWith(".css")  ||
           FileName.EndsWith(".forward")  ||
           FileName.EndsWith(".htaccess")  ||
           FileName.EndsWith(".map")  ||
           FileName.EndsWith(".pwd")  ||
           FileName.EndsWith(".grp")  ||
           FileName.EndsWith(".ctl")       
         )
        {
          return false;
        }
        return true;
      }

      
      /// <summary>
      /// This option is mainly used to allow only Administrators to replace files that are marked
      /// as read only, because in Windows XP Pro and higher, those files that are marked read only
      /// can be overwritten by anyone else with that permission. This relates back to allowing
      /// Software Updates to occur securely and to prevent dispone access.
      /// </summary>
      /// <param name="oDirName"></param>
      public static void UnsetReadOnlyOnDirectory(string oDirName)
      {
          DirectoryInfo directory = new DirectoryInfo(oDirName);
          foreach (FileInfo file in directory.GetFiles())
          {
            // Only the read-only bit is cleared; every other attribute stays as it was. Folder
            // attributes are left untouched.
            file.Attributes &= ~FileAttributes.ReadOnly;
          }
          foreach (DirectoryInfo subdir in directory.GetDirectories())
          {
            UnsetReadOnlyOnDirectory(subdir.FullName);
          }
      }

      public enum FTPTypes
      {
        /// <summary>
        /// The numbers are explicit, so callers that store or pass the value as an integer keep
        /// working if members are reordered.
        /// </summary>
        PassiveMode = 0,
        WindowsFTP = 1,
        SecureFTP = 2
      }

  }


  // stuff used for several different types of FTP Operations.
  internal class FTPShared
  {
      /// <summary>
      /// Turns one listing line, plus the index of its date stamp, into a result of type T; a null
      /// result means the line is skipped.
      /// </summary>
      internal delegate T ProcessLine<T>(string LineText, int BestIndex, bool PassiveMode, FTPObjectType FTPObjectType);

      internal static string[] MONTH_LIST = { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"};

      internal static T GetFileOrFolderName<T>(string OutputLine, FTPObjectType FTPObjectType, FTPShared.ProcessLine<T> LineProcessor, bool PassiveMode) where T : class
      {

      T Result = default(T);

        // Lines of 14 characters or fewer cannot hold a date stamp; the leading 'd' of a
        // Unix-style listing marks a folder, so only lines whose kind matches the one asked for
        // are parsed.
        if ((OutputLine.Length > 14) && ((OutputLine[0] == 'd') == (FTPObjectType == FTPObjectType.Folder)))
        {
            int BestIndex = -1;
            foreach (string month in MONTH_LIST)
            {
                int Index = OutputLine.IndexOf(" " + month + " ");
                if (Index != -1)
                {
                    // The earliest " Mmm " match is the date field; a later match could be part of
                    // the file name, such as "report Jan 2.txt".
                    if ((BestIndex == -1) || (Index < BestIndex))
                    {
                        BestIndex = Index;
                    }
                }
            }

          if (BestIndex != -1)
          {
            Result = LineProcessor(OutputLine, BestIndex, PassiveMode, FTPObjectType);
            }
        }

        return Result;

        
    }

    internal static string ProcessFileOrFolderName(string LineText, int BestIndex, bool PassiveMode, FTPObjectType FTPObjectType)
    {
        string CurrentCandidate = null;
        // The 14 characters from BestIndex cover the leading space and the "Mmm dd hh:mm" or "Mmm
        // dd  yyyy" stamp, so the name starts just after them; a line whose stamp ends the line
        // leaves an empty remainder and gives null.
        string Remainder = LineText.Substring(BestIndex + 14);

        if ((Remainder != null) && (Remainder.Length > 0))
            {

                bool Process;
                if (PassiveMode && FTPObjectType == FTPObjectType.Folder)
                {
                    // In passive mode a folder line that holds only the carriage return after the
                    // date has no name and is skipped.
                    Process = Remainder != "\r";
                }
            else
            {
                string CurrentCandidateSymbol = ".";
                string CurrentCandidateSymbol2 = "..";
                if (PassiveMode)
                {
                    // Passive listings keep the trailing carriage return, so the dot entries must
                    // be matched with it included.
                    CurrentCandidateSymbol += "\r";
                    CurrentCandidateSymbol2 += "\r";
                }

                Process = (
                             (Remainder != CurrentCandidateSymbol) &&
                             (Remainder != CurrentCandidateSymbol2)
                         );

                }

            if (Process)
                {
                if (PassiveMode && Remainder.EndsWith("\r"))
                    {
                    CurrentCandidate = Remainder.Substring(0, Remainder.Length - 1);
                    } else
                    {
                    CurrentCandidate = Remainder;
                    }
                }

        }

        return CurrentCandidate;

    }

    internal static FTPFileCouplet ProcessFileNameAndSizeAndModifiedDate(string LineText, int BestIndex, bool PassiveMode, FTPObjectType FTPObjectType)
    {
        string Remainder = LineText.Substring(BestIndex + 14);
        FTPFileCouplet CurrentCandidate = null;

        if ((Remainder != null) && (Remainder.Length > 0))
        {
            if (Remainder != "\r")
            {
            CurrentCandidate = new FTPFileCouplet();

            // The size is taken as the last space-separated field before the date, as in
            // "-rw-r--r-- 1 u g 2048 Jan 05 10:30 a.txt" giving 2048; a non-numeric field there
            // makes Convert.ToInt64 throw.
            string[] fileItemDetails = LineText.Substring(0, BestIndex).Split(new char[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries);

            CurrentCandidate.FileSize = Convert.ToInt64(fileItemDetails[fileItemDetails.Length - 1]);

            if (Remainder.EndsWith("\r"))
            {
            CurrentCandidate.FileName = Remainder.Substring(0, Remainder.Length - 1);
            }
            else
            {
            CurrentCandidate.FileName = Remainder;
            }

            // TrimStart and TrimEnd with an empty array strip white space, so " Jan 05 10:30"
            // becomes "Jan 05 10:30"; a recent file lists a time, an older one a year, and if
            // neither format matches the date stays DateTime.MinValue.
            string modDate = LineText.Substring(BestIndex, 14).TrimStart(new char[] { }).TrimEnd(new char[] { });
            DateTime modDateTime;
            // The time-only form carries no year, so TryParseExact fills in the current year.
            if (DateTime.TryParseExact(modDate, "MMM dd HH:mm", CultureInfo.InvariantCulture, DateTimeStyles.None, out modDateTime))
                {
                  CurrentCandidate.FileModifiedDate = modDateTime;
                } else if (DateTime.TryParseExact(modDate, "MMM dd  yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, out modDateTime))
                {
                  CurrentCandidate.FileModifiedDate = modDateTime;
            }
            }
        }

        return CurrentCandidate;

    }
  }

}
