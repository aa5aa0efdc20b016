namespace IxroVex.Sound
{
	/// <summary>
	/// Enumerated type that represents the synchronous or asynchronous control of Control.PlayBinFile.
	/// </summary>
	public enum SoundOptions
	{
		Asynchronous	= 1,		/// Plays the file in Asynchronous mode
		/// <summary>
		/// An unset SoundOptions field is 0, which means Synchronous playback.
		/// </summary>
		Synchronous		= 0,		/// Plays the file in Synchronous mode
		AsynchronousLoop= 9			/// Plays the file in a continuous loop Asynchronously.  Must call Control.StopBinFilePlay to exit loop.
	}
}
