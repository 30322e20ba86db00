using System;
using System.Web.UI;
using DrawingImageFormat = System.Drawing.Imaging.ImageFormat;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// Captcha Class
	/// </summary>
	[ToolboxData("<{0}:Captcha runat=server></{0}:Captcha>")]
	public class Captcha : CodeImage, ICaptcha
	{
		#region Constructors and Ininializers
		private static readonly DrawingImageFormat[] Formats = {DrawingImageFormat.Jpeg , DrawingImageFormat.Gif , DrawingImageFormat.Png , DrawingImageFormat.Bmp};

		private bool _soundEnabled;
		private bool _reloadEnabled;
		#endregion

		#region Events
		/// <summary>
		/// Raised before each image is drawn
		/// </summary>
		public event EventHandler PreDrawCaptchaImage;
		#endregion

		#region Public Properties
		/// <summary>
		/// Format of the served image
		/// </summary>
		public ImageFormatEnum ImageFormat
		{
			get {return (ImageFormatEnum)Array.IndexOf(Formats , Format);}
			set {Format = Formats[(int)value];}
		}

		public bool SoundEnabled
		{
			get {return _soundEnabled;}
			set {_soundEnabled = value;}
		}

		public bool ReloadEnabled
		{
			get {return _reloadEnabled;}
			set {_reloadEnabled = value;}
		}
		#endregion

		#region Protected Methods
		protected override void OnPreRender(EventArgs e)
		{
			if(PreDrawCaptchaImage != null)
				PreDrawCaptchaImage(this , EventArgs.Empty);
			base.OnPreRender(e);
		}
		#endregion
	}
}
