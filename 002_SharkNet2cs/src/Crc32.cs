using System.Text;

/// <summary>
/// Runs two reflected CRC-32s side by side: table 0 uses 0xEDB88320 (CRC-32) and table 1 uses
/// 0x82F63B78 (CRC-32C). The complemented first result goes in the low 32 bits and the second in
/// the high 32 bits.
/// </summary>
public class Crc32
{
	uint[][] table = new uint[2][];
	// CRC state
	ulong[] sCRC = new ulong[]{0xFFFFFFFF, 0xFFFFFFFF};

	public ulong ComputeChecksum(byte[] bytes)
	{
		// Empty input leaves both states at 0xFFFFFFFF, so the result is 0.
		ulong[] checksum = new ulong[]{0xFFFFFFFF, 0xFFFFFFFF};

		for (int j=0; j<2; j++)
		{
			for (int i = 0; i < bytes.Length; ++i)
			{
				// & binds tighter than ^, so the low state byte is XORed with the data byte.
				byte index = (byte)(checksum[j] & 0xFF ^ bytes[i]);
				checksum[j] = (uint)((checksum[j] >> 8) ^ table[j][index]);
			}
		}
		return ~(checksum[0] | (checksum[1] << 32));  // return 1's complement value (concatenated)
	}

	public ulong ComputeChecksum( int[] ints )
	{
		ulong[] checksum = new ulong[]{0xFFFFFFFF, 0xFFFFFFFF};
		uint index = 0;

		for (int j=0; j<2; j++)
		{
			// Octets go in from low to high, so the same values give the same result as repeated
			// UpdateChecksum(uint) calls after StartChecksum.
			for (int i = 0; i < ints.Length; ++i)
			{
				// lowest octet
				index = (uint)(ints[i] & 0xFF);
				byte lookup = (byte)(checksum[j] & 0xFF ^ index);
				checksum[j] = (uint)((checksum[j] >> 8) ^ table[j][lookup]);

				// second octet
				index = (uint)((ints[i] >> 8) & 0xFF);
				lookup = (byte)(checksum[j] & 0xFF ^ index);
				checksum[j] = (uint)((checksum[j] >> 8) ^ table[j][lookup]);

				// third octet
				index = (uint)((ints[i] >> 16) & 0xFF);
				lookup = (byte)(checksum[j] & 0xFF ^ index);
				checksum[j] = (uint)((checksum[j] >> 8) ^ table[j][lookup]);

				// highest octet
				index = (uint)((ints[i] >> 24) & 0xFF);
				lookup = (byte)(checksum[j] & 0xFF ^ index);
				checksum[j] = (uint)((checksum[j] >> 8) ^ table[j][lookup]);
			}
		}
		return ~(checksum[0] | (checksum[1] << 32));  // return 1's complement value (concatenated)
	}
		
	// Initialize for beginning of new checksum
	public ulong StartChecksum()
	{
		// Resetting both halves makes the returned value 0, the same as the checksum of no data.
		sCRC[0] = 0xFFFFFFFF;
		sCRC[1] = 0xFFFFFFFF;
		return ~(sCRC[0] | (sCRC[1] << 32));
	}
		
	// Use when you need to add more data to an existing checksum
	public ulong UpdateChecksum(uint uiData)
	{
		// Continues from whatever state earlier calls on this instance left. Call StartChecksum
		// first to begin a new sequence.
		// four bytes of data in one function call
		for (int l = 0; l<2; l++)
		{
			// lowest octet
			uint index;
			index = (uiData) & 0xFF;
			byte lookup = (byte)(sCRC[l] & 0xFF ^ index);
			sCRC[l] = (uint)((sCRC[l] >> 8) ^ table[l][lookup]);

			index = (uiData >> 8) & 0xFF;
			lookup = (byte)(sCRC[l] & 0xFF ^ index);
			sCRC[l] = (uint)((sCRC[l] >> 8) ^ table[l][lookup]);

			index = (uiData >> 16) & 0xFF;
			lookup = (byte)(sCRC[l] & 0xFF ^ index);
			sCRC[l] = (uint)((sCRC[l] >> 8) ^ table[l][lookup]);

			// highest octet
			index = (uiData >> 24) & 0xFF;
			lookup = (byte)(sCRC[l] & 0xFF ^ index);
			sCRC[l] = (uint)((sCRC[l] >> 8) ^ table[l][lookup]);
		}
		return ~(sCRC[0] | (sCRC[1] << 32)); // return 1's complement value (concatenated)
	}
		
	// Use when you need to add more data to an existing checksum
	public ulong UpdateChecksum( string asciiString )
	{
		// Encoding.ASCII turns characters outside 0-127 into '?', and a null string throws
		// ArgumentNullException.
		byte[] bytes = System.Text.Encoding.ASCII.GetBytes(asciiString);
		
		for (int j=0; j<2; j++)
		{
			for (int i = 0; i < bytes.Length; ++i)
			{
				byte index = (byte)(sCRC[j] & 0xFF ^ bytes[i]);
				sCRC[j] = (sCRC[j] >> 8) ^ table[j][index];
			}
		}
		return ~(sCRC[0] | (sCRC[1] << 32)); // return 1's complement value (concatenated)
	}
		
	public Crc32()
	{
		// initialize CRC table
		uint[] polynomial = new uint[]{0xEDB88320, 0x82F63B78};
		uint i, j;

		table[0] = new uint[256];
		table[1] = new uint[256];
		uint value = 0;
		for (j=0; j<2; j++)
		{
			for (i = 0; i<table[j].Length; ++i)
			{
				value = i;
		
				for (int k = 8; k > 0; --k)
				{
					if ((value & 1) == 1)
						value = (value >> 1) ^ polynomial[j];
					else
						value >>= 1;
				}
				table[j][i] = value;
			}
		}
	}
}
