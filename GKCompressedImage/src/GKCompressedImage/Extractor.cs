/*
 * Holds the state of an image reader that renders into a bitmap, along with the band-to-color
 * mapping and display mode used for that rendering. The constructor starts with no reader, a 1x1
 * placeholder bitmap and the true-color mapping. It also initializes native status strings, which
 * disposal later terminates. Setting DisplayType rewrites the shared BandsMap before the mode is
 * stored. Disposal, whether explicit or from the finalizer, closes the reader and terminates the
 * status strings.
 */
using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Drawing.Imaging;
using msclr.interop;

namespace GKCompressedImage
{
	/// <summary>
	/// Maps each display color channel to a 1-based band number of the source image; the defaults
	/// are bands 1, 2 and 3 for red, green and blue.
	/// </summary>
	public class BandsMap
	{
		public BandsMap()
		{
			this._Red = 1;
			this._Green = 2;
			this._Blue = 3;
		}

		private int _Red;
		private int _Green;
		private int _Blue;

		public int Red { get { return _Red; } set  { this._Red = value; }}
		public int Green { get { return _Green; } set { this._Green = value; } }
		public int Blue { get { return _Blue; } set { this._Blue = value; } }
	}

	public class ExtractorErrorsException : Exception
	{
		public ExtractorErrorsException(string message, Exception innerException)
			: base(message, innerException)
		{
		}

		public ExtractorErrorsException(string message)
			: base(message)
		{
		}

		public ExtractorErrorsException()
			: base("An error occured in Extractor object")
		{
		}
	}

	public enum DisplayTypeEnum
	{
		NIRRed = 1,
		TrueColor = 0
	}

	public partial class Extractor : IDisposable
	{
		unsafe public Extractor()
		{
			_Reader = null;
			// A 1x1 24-bit bitmap stands in until an image is rendered, so Bitmap does not start
			// out null.
			_Bitmap = new Bitmap(1, 1, PixelFormat.Format24bppRgb);
			_Bands = new BandsMap();
			_DisplayType = DisplayTypeEnum.TrueColor;
			NativeSupport.initializeStatusStrings();
		}
		
		~Extractor()
		{
			this.Dispose(false);
		}

		public string FullPath { get { return this._FullPath;  } }
		public Bitmap Bitmap {get{  return _Bitmap;  }}
		public double Width { get { return this._Width; } }
		public double Height { get { return this._Height;  } }
		public double XRes { get { return _XRes; } }
		public double YRes { get { return _YRes; } }
		public double XUL { get { return this._XUL; } }
		public double YUL { get { return this._YUL; } }
		public double MinMagnification { get { return this._MinMagnification; } }
		public double MaxMagnification { get { return this._MaxMagnification; } }


		/// <summary>
		/// True until a reader is assigned; the constructor leaves it null.
		/// </summary>
		unsafe public bool IsEmpty { get { return this._Reader == null; } }

		public BandsMap Bands { get { return this._Bands; } }

		public int BandsCount { get { return this._BandsCount; } }

		/// <summary>
		/// The mapping is updated first, so a value outside the enum throws and leaves both the
		/// mode and the bands unchanged.
		/// </summary>
		public DisplayTypeEnum DisplayType { get { return this._DisplayType; } set { this.UpdateDisplayType(value); this._DisplayType = value; } }

		private void UpdateDisplayType(DisplayTypeEnum displayType)
		{
			switch (displayType)
			{
				case DisplayTypeEnum.TrueColor:
					//to make 1,2,3 as RGB mapping
                    this._Bands.Red = 1;
					this._Bands.Green = 2;
					this._Bands.Blue = 3;
					break;
				case DisplayTypeEnum.NIRRed:
					//to make 4,2,3 as NIR mapping
					this._Bands.Red = 4;
					this._Bands.Green = 2;
					this._Bands.Blue = 3;
					break;
				default:
					// Reached for cast values such as (DisplayTypeEnum)5.
					throw new ExtractorErrorsException("Invalid argument");
			}
		}

		#region IDisposable Members

		private void DisposeManaged()
		{
			this.Cleanup();
		}

		private void Cleanup()
		{
			this.Close();
			NativeSupport.terminateStatusStrings();
		}

		/// <summary>
		/// Both branches end in Cleanup, so a finalizer run closes the reader and terminates the
		/// status strings just as an explicit Dispose does.
		/// </summary>
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				this.DisposeManaged();
			}
			else
			{
				this.Cleanup();
			}
		}
		#region IDisposable Members
		public void Dispose()
		{
			Dispose(true);
			// Stops the finalizer from repeating Cleanup after an explicit Dispose.
			GC.SuppressFinalize(this);
		}
		#endregion
		#endregion

		private Bitmap _Bitmap;
		private double _Width;
		private double _Height;
		private double _XRes;
		private double _YRes;
		private double _XUL;
		private double _YUL;
		private double _MinMagnification;
		private double _MaxMagnification;
		private string _FullPath;
		private BandsMap _Bands;
		private int _BandsCount;
		private DisplayTypeEnum _DisplayType;

		/// <summary>
		/// Native reader pointer; null means no image is open, as IsEmpty reports.
		/// </summary>
		unsafe private LizardTech.LTIImageFilter* _Reader;
		unsafe private void* _Buffer;
		private uint _BufferSize;
	}
}
