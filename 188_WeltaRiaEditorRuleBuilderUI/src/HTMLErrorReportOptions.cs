/*
 * Holds three settings for an HTML error report: a detail level and two flags for edit and delete
 * links. Each is a plain field behind a property that assigns only when the value differs. Both
 * flags start false.
 */
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI
{
	public class HTMLErrorReportOptions
	{
		//**************************************
		// DATA
		private HTMLErrorReportDetailLevels oDetailLevel;
		public HTMLErrorReportDetailLevels DetailLevel
		{
			get{ return oDetailLevel;}
			set
			{
				if(oDetailLevel != value)
				{
					oDetailLevel = value;
				}
			}
		}
		
		private bool bShowEditLink;
		public bool ShowEditLink
		{
			get{ return bShowEditLink;}
			set
			{
				if(bShowEditLink != value)
				{
					bShowEditLink = value;
				}
			}
		}

		private bool bShowDeleteLink;
		public bool ShowDeleteLink
		{
			get{ return bShowDeleteLink;}
			set
			{
				if(bShowDeleteLink != value)
				{
					bShowDeleteLink = value;
				}
			}
		}

		//**************************************
		// CONSTRUCTORS		
		public HTMLErrorReportOptions()
		{}
	}
}
