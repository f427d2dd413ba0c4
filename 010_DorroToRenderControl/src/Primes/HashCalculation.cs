// The rest of HashCalculation: the seeded hash over a byte array, with the
// mixing constants m and r declared beside Hash(byte[]).
namespace DorroTo.RenderControl.Primes
{
	internal static partial class HashCalculation
	{
		public static uint Hash(byte[] data, uint seed)
		{
			int length = data.Length;
			uint h = seed ^ (uint)length;
			int i = 0;
			for (; length - i >= 4; i += 4)
			{
				uint k = (uint)(data[i] | data[i + 1] << 8 | data[i + 2] << 16 | data[i + 3] << 24);
				k *= m;
				k ^= k >> r;
				k *= m;
				h *= m;
				h ^= k;
			}
			switch (length - i)
			{
				case 3: h ^= (uint)data[i + 2] << 16; goto case 2;
				case 2: h ^= (uint)data[i + 1] << 8; goto case 1;
				case 1: h ^= data[i]; h *= m; break;
			}
			h ^= h >> 13;
			h *= m;
			h ^= h >> 15;
			return h;
		}
	}
}
