/*
 * Extends the CodeImage control with an optional WAV playback link and a reload button, and keeps
 * its drawing settings across postbacks. OnPreRender raises PreDrawCaptchaImage, then runs the
 * base step. If sound is on, it then caches a WAV of the current code under a fresh GUID, which
 * Render writes into the link. SaveViewState packs the settings into view state by position, and
 * LoadViewState unpacks them.
 */
using System;
using System.Drawing;
using System.Web.Caching;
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
		const string KeySettings      = "TalmerelViewStateSettings";
		const string KeySoundEnabled  = "TalmerelViewStateSoundEnabled";
		const string KeyReloadEnabled = "TalmerelViewStateReloadEnabled";

		/// <summary>
		/// Indexed by ImageFormatEnum, so its order must match the enum's: Jpeg 0, Gif 1, Png 2,
		/// Bmp 3.
		/// </summary>
		private static readonly DrawingImageFormat[] Formats = {DrawingImageFormat.Jpeg , DrawingImageFormat.Gif , DrawingImageFormat.Png , DrawingImageFormat.Bmp};

		private string _soundID;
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
			// A Format that is not in Formats makes IndexOf return -1, and that -1 is cast to the
			// enum unchanged.
			get {return (ImageFormatEnum)Array.IndexOf(Formats , Format);}
			set {Format = Formats[(int)value];}
		}

		/// <summary>
		/// Shows a link that plays the code as sound
		/// </summary>
		public bool SoundEnabled
		{
			// A value that was never set reads as false; the null check keeps the unboxing from
			// throwing.
			get {return ViewState[KeySoundEnabled] != null && (bool)ViewState[KeySoundEnabled];}
			set {ViewState[KeySoundEnabled] = value;}
		}

		/// <summary>
		/// Shows a button that brings a new code and image
		/// </summary>
		public bool ReloadEnabled
		{
			get {return ViewState[KeyReloadEnabled] != null && (bool)ViewState[KeyReloadEnabled];}
			set {ViewState[KeyReloadEnabled] = value;}
		}
		#endregion

		#region Protected Methods
		protected override void OnPreRender(EventArgs e)
		{
			if(PreDrawCaptchaImage != null)
				PreDrawCaptchaImage(this , EventArgs.Empty);
			base.OnPreRender(e);

			if(SoundEnabled)
			{
				_soundID = Guid.NewGuid().ToString();
				// The entry expires 20 minutes from now with no sliding window; High priority
				// makes it less likely to be evicted early.
				this.Page.Cache.Add(_soundID , new SoundGenerator(_code).Sound , null , DateTime.Now.AddMinutes(20) , TimeSpan.Zero , CacheItemPriority.High , null);
			}
		}

		protected override void Render(HtmlTextWriter output)
		{
			base.Render(output);
			// _soundID stays null unless OnPreRender ran with sound on.
			if(_soundID != null)
				output.Write("<a href=\"TalmerelCaptchaImage.aspx?imageID={0}&amp;imageType=wav\">Play sound</a>" , _soundID);
			if(ReloadEnabled)
				output.Write("<input type=\"submit\" name=\"{0}\" value=\"Reload\" />" , UniqueID);
		}

		/// <summary>
		/// Settings kept by CodeImage last across postbacks
		/// </summary>
		protected override void LoadViewState(object savedState)
		{
			base.LoadViewState(savedState);
			object[] settings = (object[])ViewState[KeySettings];
			if(settings != null)
			{
				CodeType    = (CodeTypeEnum)settings[0];
				CodeLength  = (int)settings[1];
				TextStyle   = (TextStyleEnum)settings[2];
				ImageSize   = (Size)settings[3];
				ImageFormat = (ImageFormatEnum)settings[4];
			}
		}

		protected override object SaveViewState()
		{
			// Positions 0 to 4 here must match the casts in LoadViewState. The array is stored
			// before the base call so that it becomes part of the saved state.
			ViewState[KeySettings] = new object[]{CodeType , CodeLength , TextStyle , ImageSize , ImageFormat};
			return base.SaveViewState();
		}
		#endregion
	}
}
