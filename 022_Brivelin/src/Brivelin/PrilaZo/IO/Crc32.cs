namespace Brivelin.PrilaZo.IO
{
	/// <summary>
	/// Crc32.
	/// </summary>
	public sealed class Crc32
	{
		private static uint[] g_CRCTable;

		public static uint
		Encode (byte[] buf, uint len)
		{
			if (g_CRCTable == null)
			{
				g_CRCTable = new uint [256];
				for (uint i = 0; i < 256; i++)
				{
					uint r = i;
					for (uint j = 0; j < 8; j++)
						if ((r & 1) != 0)
							r = (r >> 1) ^ 0xEDB88320;
						else
							r >>= 1;
					g_CRCTable[i] = r;
				}
			}

			uint crc = 0xFFFFFFFF;
			for (uint i = 0; i < len; i++)
			{
				crc = g_CRCTable[(crc ^ buf[i]) & 0xFF ] ^ (crc >> 8);
			}

			return crc ^ 0xFFFFFFFF;
		}

		/// <summary>
		/// The CRC of the next len bytes of the stream (read from its current position).
		/// </summary>
		public static uint
		Encode (System.IO.Stream stream, uint len)
		{
			byte[] buf = new byte[len];
			int read = 0;
			while (read < len)
			{
				int n = stream.Read(buf, read, (int)len - read);
				if (n <= 0) break;
				read += n;
			}
			return Encode(buf, (uint)read);
		}
	}
}
