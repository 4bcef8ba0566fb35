// Stand-in: a Windows Runtime buffer, of which the callers read only the length.
namespace Windows.Storage.Streams
{
	public interface IBuffer
	{
		/// <summary>
		/// The number of bytes in the buffer.
		/// </summary>
		uint Length { get; }
	}
}
