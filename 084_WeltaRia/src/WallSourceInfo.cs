using System;
using System.Linq;

namespace WeltaRia
{
	/// <summary>
	/// This is a an info object to support double orientation wall definitions.
	/// In particular, it is used to pass the "source" wall to a destination wall
	/// that is converting the dimensions of any embedded items from the originating
	/// orientation to its own orientation.
	/// </summary>
	public class WallSourceInfo
	{
		AWindowGroup sourceWall;
		String sourceWallName;
		Int32 sourceWallIndex;

		/// <summary>
		/// The wall name also serves as the ToString text.
		/// </summary>
		public WallSourceInfo(AWindowGroup wall, String wallName, Int32 wallIndex)
		{
			this.sourceWall = wall;
			this.sourceWallName = wallName;
			this.sourceWallIndex = wallIndex;
		}

		public AWindowGroup SourceWall
		{
			get
			{
				return this.sourceWall;
			}
			set
			{
				this.sourceWall = value;
			}
		}

		public String SourceWallName
		{
			get
			{
				return this.sourceWallName;
			}
			set
			{
				this.sourceWallName = value;
			}
		}

		public Int32 SourceWallIndex
		{
			get
			{
				return this.sourceWallIndex;
			}
			set
			{
				this.sourceWallIndex = value;
			}
		}

		/// <summary>
		/// Returns the wall name so the object shows by name in lists and debugging; null if no
		/// name was given.
		/// </summary>
		public override String ToString()
		{
			return this.sourceWallName;
		}
	}
}
