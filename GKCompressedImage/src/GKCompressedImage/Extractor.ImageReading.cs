using System;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Drawing.Imaging;

namespace GKCompressedImage
{
	public partial class Extractor
	{
		/// <summary>Opens a JPEG 2000 image.</summary>
		public void OpenJP2(string fullPath)
		{
			this.Open(fullPath);
		}

		/// <summary>Opens a MrSID image; only where the decoder holds a MrSID driver.</summary>
		public void OpenSID(string fullPath)
		{
			if (!LizardTech.LTIImageFilter.HasDecoder("MrSID"))
			{
				throw new ExtractorErrorsException("MrSID (.sid) images can't be decoded here (no MrSID decoder): " + fullPath);
			}
			this.Open(fullPath);
		}

		unsafe private void Open(string fullPath)
		{
			this.Close();
			this._Reader = LizardTech.LTIImageFilter.Open(fullPath);
			if (this._Reader == null)
			{
				throw new ExtractorErrorsException("Unable to open " + fullPath + ": " + LizardTech.LTIImageFilter.LastError);
			}
			this._FullPath = fullPath;
			this._Width = this._Reader->Width;
			this._Height = this._Reader->Height;
			this._BandsCount = this._Reader->NumBands;
			this._Reader->GetGeoCoord(out this._XUL, out this._YUL, out this._XRes, out this._YRes);
			//each resolution level halves the image
			this._MinMagnification = 1.0 / (1 << this._Reader->ResolutionLevels);
			this._MaxMagnification = 1.0;
		}

		/// <summary>
		/// Fills Bitmap with the area from (ulx, uly) to (lrx, lry) in world coordinates, at the magnification
		/// (1 full resolution, 0.5 half), through Bands.Red/Green/Blue. Parts off the image stay black.
		/// </summary>
		unsafe public void Extract(double ulx, double uly, double lrx, double lry, double magnification)
		{
			if (this._Reader == null)
			{
				throw new ExtractorErrorsException("No image is open");
			}

			//the area in pixels of the image
			double x0 = (ulx - this._XUL) / this._XRes;
			double y0 = (uly - this._YUL) / this._YRes;
			double x1 = (lrx - this._XUL) / this._XRes;
			double y1 = (lry - this._YUL) / this._YRes;
			int bitmapWidth = (int)Math.Round((x1 - x0) * magnification);
			int bitmapHeight = (int)Math.Round((y1 - y0) * magnification);
			if (bitmapWidth < 1 || bitmapHeight < 1)
			{
				throw new ExtractorErrorsException("The area to extract is empty");
			}
			Bitmap bitmap = new Bitmap(bitmapWidth, bitmapHeight, PixelFormat.Format24bppRgb);

			//the part of the area that lies on the image, and where it goes in the bitmap
			int srcLeft = Math.Max(0, (int)Math.Floor(x0));
			int srcTop = Math.Max(0, (int)Math.Floor(y0));
			int srcRight = Math.Min((int)this._Width, (int)Math.Ceiling(x1));
			int srcBottom = Math.Min((int)this._Height, (int)Math.Ceiling(y1));
			int dstLeft = (int)Math.Round((srcLeft - x0) * magnification);
			int dstTop = (int)Math.Round((srcTop - y0) * magnification);
			int dstWidth = (int)Math.Round((srcRight - x0) * magnification) - dstLeft;
			int dstHeight = (int)Math.Round((srcBottom - y0) * magnification) - dstTop;
			//whole pixels reach past an area that starts or ends inside one: only what falls in the bitmap is kept
			Rectangle kept = Rectangle.Intersect(new Rectangle(dstLeft, dstTop, dstWidth, dstHeight), new Rectangle(0, 0, bitmapWidth, bitmapHeight));

			if (srcRight > srcLeft && srcBottom > srcTop && kept.Width > 0 && kept.Height > 0)
			{
				int bandSize = dstWidth * dstHeight;
				if ((uint)(bandSize * 3) > this._BufferSize)
				{
					if (this._Buffer != null)
					{
						NativeSupport.DeleteArray(this._Buffer);
					}
					this._Buffer = Marshal.AllocHGlobal(bandSize * 3).ToPointer();
					this._BufferSize = (uint)(bandSize * 3);
				}

				//red, green and blue one after the other in the buffer
				int[] bands = { this._Bands.Red, this._Bands.Green, this._Bands.Blue };
				for (int i = 0; i < 3; i++)
				{
					if (!this._Reader->Read(bands[i], srcLeft, srcTop, srcRight - srcLeft, srcBottom - srcTop,
						(byte*)this._Buffer + i * bandSize, dstWidth, dstHeight))
					{
						bitmap.Dispose();
						throw new ExtractorErrorsException("Unable to read band " + bands[i] + " of " + this._FullPath + ": " + LizardTech.LTIImageFilter.LastError);
					}
				}

				BitmapData data = bitmap.LockBits(kept, ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
				byte* red = (byte*)this._Buffer;
				byte* green = red + bandSize;
				byte* blue = green + bandSize;
				for (int row = 0; row < kept.Height; row++)
				{
					byte* pixel = (byte*)data.Scan0 + row * data.Stride;
					for (int col = 0; col < kept.Width; col++)
					{
						int k = (row + kept.Top - dstTop) * dstWidth + col + kept.Left - dstLeft;
						pixel[0] = blue[k];
						pixel[1] = green[k];
						pixel[2] = red[k];
						pixel += 3;
					}
				}
				bitmap.UnlockBits(data);
			}

			this._Bitmap = bitmap;
		}

		/// <summary>Closes the image and frees the buffer; the properties keep their values.</summary>
		unsafe public void Close()
		{
			if (this._Reader != null)
			{
				LizardTech.LTIImageFilter.Delete(this._Reader);
				this._Reader = null;
			}
			if (this._Buffer != null)
			{
				NativeSupport.DeleteArray(this._Buffer);
				this._Buffer = null;
				this._BufferSize = 0;
			}
		}
	}
}
