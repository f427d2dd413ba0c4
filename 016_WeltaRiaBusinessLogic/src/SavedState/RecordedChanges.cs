/*
 * Declares a serializable list of RecordedChange entries, and gives its base class version 1 and
 * the RecordedChange element type.
 */
using System;

using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState
{
	public class RecordedChanges : WELLERIAWebServicesCommonBinarySerializationList<RecordedChange>
	{
		protected const short _binarySerializeVersion = 1;

		protected override short BinarySerializeVersion
		{
			get { return _binarySerializeVersion; }
		}


		protected override Type ChildObjectType
		{
			get
			{
				return typeof(WeltaRia.BusinessLogic.SavedState.RecordedChange);
			}
		}

		public RecordedChanges() : base()
		{
		}

	}
}
