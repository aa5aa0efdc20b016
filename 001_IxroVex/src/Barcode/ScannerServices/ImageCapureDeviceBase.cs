using System;
using System.IO;

namespace IxroVex.Barcode.ScannerServices
{
    /// <summary>
    /// Indicates whether barcode scanning is enabled.
    /// </summary>
    public enum BarcodeScanningState
    {
        /// <summary>
        /// Disabled barcode scanning.
        /// </summary>
        Disabled = 0,
        /// <summary>
        /// Enabled barcode scanning.
        /// </summary>
        Enabled = 1
    }
    /// <summary>
    /// Implementers must also honour the Maximum and Minimum bounds when setting the image size
    /// properties.
    /// </summary>
    internal interface ImageCaptureDeviceBase : IDisposable
    {
        /// <summary>
        /// Gets the name of the imager device.
        /// </summary>
        string Name
        {
            get;
            set;
        }
        /// <summary>
        /// Removes all resources associated with the device.
        /// </summary>
        void Dispose();

		/// <summary>
		///  Restores the hardware and driver to the default settings.
		/// </summary>
		void DefaultSettings();
        /// <summary>
        /// Captures a new image from the sled.
        /// </summary>
        /// <param name="fileSpecification">The file to save the captured image as.</param>
        void CaptureImage(FileInfo fileSpecification);
        /// <summary>
        /// Returns the last valid captured image.
        /// </summary>
        /// <param name="fileSpecification">The file to save the captured image as.</param>
        /// <returns>File object if last valid image exists; null otherwise.</returns>
        FileInfo CaptureLastValidImage(FileInfo fileSpecification);
        /// <summary>
        /// Enumerates the image types that are supported by this imager device.
        /// </summary>
        /// <returns>An array of the image types supported by this imager device.</returns>
        string[] EnumerateSupportedImageTypes();
        /// <summary>
        /// Activate imager image-capture when the imager trigger is pressed.
        /// </summary>
        TriggerCaptureState ImagerTriggerCaptureState
        {
            get;
            set;
        }
        /// <summary>
        /// Activate imager barcode-scanning when the imager trigger is pressed.
        /// </summary>
        BarcodeScanningState ImagerBarcodeScanningState
        {
            get;
            set;
        }
        /// <summary>
        /// Width of the image to be captured in pixels.
        /// </summary>
        int HorizontalImageSize
        {
            get;
            set;
        }
        /// <summary>
        /// The maximum supported width for a captured image in pixels.
        /// </summary>
        int MaximumHorizontalImageSize
        {
            get;
        }
        /// <summary>
        /// The minimum supported width for a captured image in pixels.
        /// </summary>
        int MinimumHorizontalImageSize
        {
            get;
        }
        /// <summary>
        /// Height of the image to be captured in pixels.
        /// </summary>
        int VerticalImageSize
        {
            get;
            set;
        }
        /// <summary>
        /// The maximum supported height for a captured image in pixels.
        /// </summary>
        int MaximumVerticalImageSize
        {
            get;
        }
        /// <summary>
        /// The minimum supported height for a captured image in pixels.
        /// </summary>
        int MinimumVerticalImageSize
        {
            get;
        }
        /// <summary>
        /// Image contrast.
        /// </summary>
        int Contrast
        {
            get;
            set;
        }
        /// <summary>
        /// Image brightness.
        /// </summary>
        int Brightness
        {
            get;
            set;
        }
        /// <summary>
        /// Exposure time in milliseconds (to 3 fixed decimal places).
        /// </summary>
        int ExposureTime
        {
            // Stored in thousandths of a millisecond, e.g. 1500 means 1.5 ms.
            get;
            set;
        }
        /// <summary>
        /// Imager sub-Sampling (merging of pixels).
        /// </summary>
        int SubSamplingFactor
        {
            // Must not exceed MaximumSubSamplingFactor.
            get;
            set;
        }
        /// <summary>
        /// The maximum imager sub-Sampling (merging of pixels).
        /// </summary>
        int MaximumSubSamplingFactor
        {
            get;
        }
        /// <summary>
        /// The maximum file size for a captured image in bytes.
        /// </summary>
        int MaximumFileSize
        {
            get;
        }
        /// <summary>
        /// Default captured image file extension.
        /// </summary>
        string ImageFileType
        {
            // Extension used for captured files; should be one of EnumerateSupportedImageTypes.
            get;
            set;
        }
        /// <summary>
        /// Use automatic exposure.
        /// </summary>
        bool AutoExposure
        {
            get;
            set;
        }
        /// <summary>
        /// Enabled the supported lights on the sled.
        /// </summary>
        bool IlluminationLedsEnabled
        {
            get;
            set;
        }
    }
}
