/*
 * Holds a file's name, size and modified date, as filled in by the FTP listing parser from one
 * directory line.
 */
using System;
using System.Security;
using System.Security.Principal;
using System.Security.Permissions;
using RunShellCommand;

using Microsoft.Win32;

namespace FileUtilities
{
  public class FTPFileCouplet
  {
     private string m_sFileName;
     private long m_lFileSize;
     public FTPFileCouplet()
     {
        this.m_sFileName = string.Empty;
        // -1 marks a size not yet set, apart from a real zero size; the parser overwrites it from
        // the listing line.
        this.m_lFileSize = -1;
        this.FileModifiedDate = DateTime.MinValue;
     }

     public FTPFileCouplet(string FileName, long FileSize)
     {
        this.m_sFileName = FileName;
        this.m_lFileSize = FileSize;
        // The date stays DateTime.MinValue here, which is also what a parsed entry keeps when
        // neither listing date format matches.
        this.FileModifiedDate = DateTime.MinValue;
     }

     public FTPFileCouplet(string FileName, long FileSize, DateTime dtFileModifiedDate)
     {
        this.m_sFileName = FileName;
        this.m_lFileSize = FileSize;
        this.FileModifiedDate = dtFileModifiedDate;
     }

     public string FileName
     {
       get
       {
          return m_sFileName;
       }
       set
       {
          m_sFileName = value;
       }
     }

     public DateTime FileModifiedDate
     {
      get; set;
     }

     public long FileSize
     {
        get
        {
          return m_lFileSize;
        }
        set
        {
          m_lFileSize = value;
        }
     }
  }

}
