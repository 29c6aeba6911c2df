// Stand-in for the BinaryFile library: reads and writes bytes on a stream.
using System.IO;

namespace BinaryFile
{
	public class BinaryFile
	{
		private Stream stream;

		/// <summary>
		/// Reading and writing bytes does not need the flag the callers pass.
		/// </summary>
		public BinaryFile(Stream stream, bool flag)
		{
			this.stream = stream;
		}

		/// <summary>
		/// Fills buffer with up to count bytes and gives the count read, 0 at the end.
		/// </summary>
		public int ReadBytes(byte[] buffer, int count)
		{
			return stream.Read(buffer, 0, count);
		}

		public void WriteBytes(byte[] buffer, int start, int count)
		{
			stream.Write(buffer, start, count);
		}
	}
}
