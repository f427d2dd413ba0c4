/*
 * Holds timing and click statistics for one configuration session and serializes them in a
 * versioned binary layout. Time spent before a timeout is carried forward in
 * PreviousSessionTimeToConfigureMS. ClearAfterAcceptAndNewOrCopyLine resets the timers when a new
 * line starts after a finished one. Click counts and processing times for each operation live in a
 * dictionary keyed by operation type.
 */
using System;
using System.Collections.Generic;

using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState
{
	public class WebConfiguratorSessionPerformanceInfo : WELLERIAWebServicesCommonBinarySerialization
	{
		protected const short _binarySerializeVersion = 2;

		public WebConfiguratorSessionPerformanceInfo()
			: base()
		{
			// The dictionary is created once here and is only cleared or refilled later, because
			// its setter is private.
			PerformanceOperationInfo = new Dictionary<PerformanceOperationType, PerformanceOperationInfo>(); 
		}

		public Double PreviousSessionTimeToConfigureMS { get; set; }
		public DateTime ConfigurationStartTimeUTC { get; set; }
		public DateTime LastUserWorkflowUTC { get; set; }
		public Double TotalProcessingMS { get; set; }
		public Double AfterProductSelectionProcessingMS { get; set; }
		public PerformanceSessionInitType SessionInitType { get; set; }
		public Dictionary<PerformanceOperationType, PerformanceOperationInfo> PerformanceOperationInfo { get; private set; }
		// New in version 2
		public Boolean? CopyPreviousChoices { get; set; }
		public Double ApplyTakeoffDataMS { get; set; }

		/// <summary>
		/// Resets the timers and stamps both the start time and the last-activity time with
		/// newStartTime, while the operation dictionary is kept. For example, true gives
		/// FinishAndNew and false gives FinishAndCopy.
		/// </summary>
		public void ClearAfterAcceptAndNewOrCopyLine(DateTime newStartTime, Boolean IsFinishAndNew)
		{
			PreviousSessionTimeToConfigureMS = 0d;
			ConfigurationStartTimeUTC = newStartTime;
			LastUserWorkflowUTC = newStartTime;
			TotalProcessingMS = 0d;
			AfterProductSelectionProcessingMS = 0d;
			SessionInitType = IsFinishAndNew ? PerformanceSessionInitType.FinishAndNew: PerformanceSessionInitType.FinishAndCopy;
			CopyPreviousChoices = null;
			ApplyTakeoffDataMS = 0d;
		}

		public void OnSessionTimeout()
		{
			// Assuming the session left off with the same state, assume that they want to pick up from the last time stamp
			PreviousSessionTimeToConfigureMS = PreviousSessionTimeToConfigureMS + LastUserWorkflowUTC.Subtract(ConfigurationStartTimeUTC).TotalMilliseconds;
		}

		/// <summary>
		/// Writes the fields in the order LoadBinarySerialization reads them, with the version 2
		/// fields placed after the operation entries.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			short version = _binarySerializeVersion;

			//version
			writer.WriteOptimized(version);

			writer.Write(PreviousSessionTimeToConfigureMS);
			writer.WriteOptimized(ConfigurationStartTimeUTC);
			writer.WriteOptimized(LastUserWorkflowUTC);
			writer.Write(TotalProcessingMS);
			writer.Write(AfterProductSelectionProcessingMS);
			writer.WriteOptimized((Int32)SessionInitType);

			writer.WriteOptimized(this.PerformanceOperationInfo.Count);
			foreach (var kvp in this.PerformanceOperationInfo)
			{
				// Each entry is the operation type as an integer, then its click count, then its
				// processing time.
				writer.WriteOptimized(Convert.ToInt32(kvp.Key));
				writer.WriteOptimized(kvp.Value.ClickCount);
				writer.Write(kvp.Value.ProcessingTimeMS);
			}

			// new at version 2
			if (this.CopyPreviousChoices != null)
			{
				// A leading flag separates null from a stored true or false.
				writer.Write(true);
				writer.Write((Boolean)this.CopyPreviousChoices);
			}
			else
			{
				writer.Write(false);
			}
			
			writer.Write(ApplyTakeoffDataMS);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// A version 1 stream ends after the operation entries, so CopyPreviousChoices and
		/// ApplyTakeoffDataMS keep their current values.
		/// </summary>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short version = reader.ReadOptimizedInt16();
			//version checking
			if (version > _binarySerializeVersion)
			{
				throw new ApplicationException(SerializationReader.GetVersionMismatchMessage());
			}

			PreviousSessionTimeToConfigureMS = reader.ReadDouble();
			ConfigurationStartTimeUTC = reader.ReadOptimizedDateTime();
			LastUserWorkflowUTC = reader.ReadOptimizedDateTime();
			TotalProcessingMS = reader.ReadDouble();
			AfterProductSelectionProcessingMS = reader.ReadDouble();
			SessionInitType = (PerformanceSessionInitType)reader.ReadOptimizedInt32();
			
			// Clears first so earlier entries do not mix with the loaded ones. A key repeated in
			// the stream overwrites the earlier entry instead of throwing.
			this.PerformanceOperationInfo.Clear();
			int loopCount = reader.ReadOptimizedInt32();
			for(int i = 0; i < loopCount ; i++)
			{
				PerformanceOperationType key = (PerformanceOperationType)reader.ReadOptimizedInt32();
				PerformanceOperationInfo value = new PerformanceOperationInfo();
				value.ClickCount = reader.ReadOptimizedInt32();
				value.ProcessingTimeMS = reader.ReadDouble();
				this.PerformanceOperationInfo[key] = value;
			}

			// new at version 2
			if (version >= 2)
			{
				if(reader.ReadBoolean() == true)
				{
					this.CopyPreviousChoices = reader.ReadBoolean();
				}
				
				ApplyTakeoffDataMS = reader.ReadDouble();
			}

			if (!CalledFromParent)
			{
				reader.Close();
			}
		}

		
	}

	/// <summary>
	/// Click count and total processing time for one operation type, stored as a value in
	/// PerformanceOperationInfo.
	/// </summary>
	public class PerformanceOperationInfo
	{
		public Int32 ClickCount{ get; set; }
		public Double ProcessingTimeMS { get; set; }

		public PerformanceOperationInfo()
		{
		}
	}
}
