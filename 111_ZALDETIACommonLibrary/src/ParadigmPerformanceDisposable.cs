/*
 * Scoped timer: construction adds a counter to the list and starts it, and Stop or Dispose stops
 * it once, so a using block times its body. With a null list, every member does nothing.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
	public class ParadigmPerformanceDisposable : IDisposable
	{
		public ParadigmPerformanceDisposable(ParadigmPerformanceList list, string nameAndDescription):this(list,nameAndDescription,nameAndDescription)
		{
		}

		public ParadigmPerformanceDisposable(ParadigmPerformanceList list, string name, string description)
		{
			if (list != null)
			{
				Timer = list.AddCounter(name, description);
				Timer.Start();
			}
		}

		public void Rename(string nameAndDescription)
		{
			Rename(nameAndDescription, nameAndDescription);
		}
		
		public void Rename(string name, string description)
		{
			if (Timer!=null)
			{
				Timer.Name = name;
				Timer.Description = description;
			}
		}

		public void Stop()
		{
			// The Stopped flag keeps a later Dispose from overwriting the stop time recorded by an
			// earlier Stop.
			if (!(Timer == null || this.Stopped))
			{
				Stopped = true;
				Timer.Stop();
			}
		}
		
		public void Dispose()
		{
			Stop();
		}

		private ParadigmPerformance Timer;
		private bool Stopped;
	}
}
