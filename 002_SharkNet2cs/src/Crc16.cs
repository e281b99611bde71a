/// <summary>
/// Computes a table-driven, bit-reflected CRC-16 with polynomial 0xA001, a start value of 0xFFFF
/// and no final inversion. The constructor fills the 256-entry table that both ComputeChecksum
/// overloads read. ComputeChecksumBytes wraps the byte overload and returns the result high byte
/// first. An empty input returns 0xFFFF.
/// </summary>
public class Crc16
{
	const ushort polynomial = 0xA001;
	ushort[] table = new ushort[256];

	public ushort ComputeChecksum(byte[] bytes)
	{
		ushort crc = 0xFFFF;
		for(int i = 0; i < bytes.Length; ++i)
		{
			byte index = (byte)(crc ^ bytes[i]);
			crc = (ushort)((crc >> 8) ^ table[index]);
		}
		return crc;
	}

	public ushort ComputeChecksum( int[] ints )
	{
		ushort crc = 0xFFFF;

		for (int i=0; i<ints.Length; i++)
		{
			// Each int is fed as four bytes, lowest byte first, so an int array gives the same CRC
			// as its little-endian byte image.
			byte index = (byte)(ints[i] & 0xFF);
			byte lookup = (byte)(crc ^ index);
			crc = (ushort)((crc >> 8) ^ table[lookup]);

			index = (byte)((ints[i] >> 8) & 0xFF);
			lookup = (byte)(crc ^ index);
			crc = (ushort)((crc >> 8) ^ table[lookup]);

			index = (byte)((ints[i] >> 16) & 0xFF);
			lookup = (byte)(crc ^ index);
			crc = (ushort)((crc >> 8) ^ table[lookup]);

			index = (byte)((ints[i] >> 24) & 0xFF);
			lookup = (byte)(crc ^ index);
			crc = (ushort)((crc >> 8) ^ table[lookup]);
		}
		return crc;
	}

	public byte[] ComputeChecksumBytes(byte[] bytes)
	{
		ushort crc = ComputeChecksum(bytes);
		return new byte[] { (byte)(crc >> 8), (byte)(crc & 0xFF) };
	}
	
	public Crc16()
	{
		ushort value;
		ushort temp;
		for (ushort i = 0; i < table.Length; ++i)
		{
			value = 0;
			temp = i;
			for(byte j = 0; j < 8; ++j)
			{
				if (((value ^ temp) & 0x0001) != 0 )
				{
					value = (ushort)((value >> 1) ^ polynomial);
					
				}
				else
				{
					value >>= 1;
					
				}
				temp >>= 1;
			}
			table[i] = value;
		}
	}
}
