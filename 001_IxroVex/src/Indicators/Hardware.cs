using System;
using IxroVex.Utility;

namespace IxroVex.Indicators
{
	// this class is not available in the published version of the API.
	/// <summary>
	/// Provides an abstraction of the hardware implementation, exposing methods and properties
	/// over the common access for customer indicator controller.
	/// </summary>
	internal interface Hardware : IDisposable
	{
		/// <summary>
		/// Queries the hardware to determine the physical number of supported Indicators.
		/// </summary>
		/// <returns>The number of supported indicator components on the device.</returns>
		int ComponentCount();

		/// <summary>
		/// This routine provides the list of Indicator colour states with the current
		/// hardware and driver version.
		/// </summary>
		/// <returns>A List of device specific colours that can be toggled.</returns>
		string[] AvailableColours();

		/// <summary>
		/// Returns the colour the indicator will be turned on to.
		/// </summary>
		/// <returns>The currently set toggle colour of the Indicator.</returns>
		string DefaultOnColour();

		/// <summary>
		/// This routine sets a range of Indicators to be toggled on.
		/// </summary>
		/// <param name="from">The first indicator component in the range to enable. component indexes
		/// are 0 based.</param>
		/// <param name="to">The last component in the range to be toggled on.</param>
		void SetLED(int from, int to);
	}
}
