/*
 * Wraps the designer FolderBrowser to pick a directory and keeps the chosen path in ReturnPath.
 * Both show methods set ReturnPath to the selected directory on OK and to "" otherwise; ShowDialog
 * also starts browsing at My Computer.
 */
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Allows the user to select a directory and return the value.
	/// </summary>
	public class SelectDirectoryDialog : System.Windows.Forms.Design.FolderNameEditor  
	{
		/// <summary>
		/// One browser is reused for every call, so a StartLocation set by ShowDialog remains in
		/// effect for later ShowDialogForEverything calls.
		/// </summary>
		private System.Windows.Forms.Design.FolderNameEditor.FolderBrowser fb = new FolderBrowser();
		private string m_sDescription = "";
		private string m_sReturnPath = "";

		public SelectDirectoryDialog()
		{
		}


		public string Description
		{
			get
			{
				return this.m_sDescription;
			}
			set
			{
				this.m_sDescription = value;
			}

		}

		/// <summary>
		/// Read-only; it holds a value only after a show method has run.
		/// </summary>
		public string ReturnPath
		{
			get
			{
				return this.m_sReturnPath ; 
			}

		}

		private DialogResult RunDialog()
		{
			fb.Description = this.Description ; 
			fb.StartLocation = FolderNameEditor.FolderBrowserFolder.MyComputer ; 
			return fb.ShowDialog() ;

		}

		public DialogResult ShowDialog()
		{
			DialogResult drResult = this.RunDialog();
			if(drResult == DialogResult.OK)
			{
				m_sReturnPath = fb.DirectoryPath ; 
				return drResult ; 
			}
			else
			{
				m_sReturnPath = "";
				return drResult ; 
			}
		}

		public DialogResult ShowDialogForEverything()
		{
			fb.Description = this.Description ; 
			DialogResult drResult = fb.ShowDialog() ;
			if(drResult == DialogResult.OK)
			{
				m_sReturnPath = fb.DirectoryPath ; 
				return drResult ; 
			}
			else
			{
				m_sReturnPath = "";
				return drResult ; 
			}
		}
	}
}
