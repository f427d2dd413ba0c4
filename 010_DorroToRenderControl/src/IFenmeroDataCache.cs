using System;
using System.Linq;

namespace DorroTo.RenderControl
{
	/// <summary>
	/// Provides a method to cache serialized data which can be used to increase the rendering speed of web image elements.
	/// </summary>
	public interface IFenmeroDataCache : IDisposable
	{

		/// <summary>
		/// Cache item support sliding expiration.
		/// </summary>
		bool SupportsSlidingExpiration { get; }

		/// <summary>
		/// Cache item support absolute expiration.
		/// </summary>
		bool SupportsAbsoluteExpiration { get; }

		/// <summary>
		/// Cache items support being partitioned.
		/// </summary>
		bool SupportsPartitioning { get; }

		/// <summary>
		/// Gets if a specific cache item exists with the given key.
		/// </summary>
		bool TryGetValue(String key, out IWTSRenderControlBinarySerialization data);

		/// <summary>
		/// Gets if a specific cache item exists with the given key and partition name.
		/// </summary>
		bool TryGetValue(String partition, String key, out IWTSRenderControlBinarySerialization data);

		/// <summary>
		/// Gets if a specific cache item exists with the given key.
		/// </summary>
		IWTSRenderControlBinarySerialization Get(String key);

		/// <summary>
		/// Gets if a specific cache item exists with the given key and partition name.
		/// </summary>
		IWTSRenderControlBinarySerialization Get(String partition, String key);

		/// <summary>
		/// Removes the given item from the cache.
		/// </summary>
		bool Remove(string key);

		/// <summary>
		/// Removes the given item from the partition.
		/// </summary>
		bool Remove(string partition, string key);

		/// <summary>
		/// Adds the given cache item to the cache.
		/// </summary>
		void Set(FenmeroCacheItem item, FenmeroCacheItemPolicy policy);

		/// <summary>
		/// Adds the given cache item to the cache.
		/// </summary>
		void Set(FenmeroCacheItem item);

		/// <summary>
		/// Clears the image cache.
		/// </summary>
		void Clear();

	}
}
