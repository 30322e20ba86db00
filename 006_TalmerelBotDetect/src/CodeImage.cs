/*
 * A web control that issues a one-use captcha. On pre-render it creates a random code, draws it
 * through ImageGenerator into a memory stream, and caches that stream under a new GUID, plus the
 * code's SHA-256 hash under KeyCode followed by the same GUID. The GUID is kept in view state.
 * Render emits an img tag carrying the GUID, DrawImage serves and removes the cached stream, and
 * Validate on postback removes the stored hash before comparing, so each image and each hash
 * serves one request.
 */
using System;
using System.IO;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Security.Cryptography;
using System.Text;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.Caching;
using System.Reflection;
namespace Talmerel.BotDetect
{
	/// <summary>
	/// Code Image Class
	/// </summary>
	[DefaultProperty("Text"),
	ToolboxData("<{0}:WebCustomControl1 runat=server></{0}:WebCustomControl1>")]
	public class CodeImage : WebControl
	{
		#region Constructors and Ininializers

		const string KeyCode    = "TalmerelViewStateHashCode";
		const string KeyImageID = "TalmerelViewStateImageID";
		
		private Size _imageSize           = new Size(250 , 50);
		private ImageFormat _format       = ImageFormat.Jpeg;
		private CodeTypeEnum _codeType    = CodeTypeEnum.AlphaNumeric;
        private int _codeLength           = 5;
		private TextStyleEnum _textStyle  = TextStyleEnum.Chess;
		internal string _code;

		#endregion

		#region Public Properties
		[Category("Data") ,
		Bindable(true) ,
		DefaultValue("")]
		public System.Drawing.Imaging.ImageFormat Format
		{
			get {return _format;}
			set {_format = value;}
		}

		[Category("Data") ,
		Bindable(true) ,
		DefaultValue("")]
		public TextStyleEnum TextStyle
		{
			get {return _textStyle;}
			set {_textStyle = value;}
		}

		[Category("Data") ,
		Bindable(true) ,
		DefaultValue("") ,
		Description("Code type of code rendered on image. It can be Alpha, Numeric, etc...")]
		public CodeTypeEnum CodeType
		{
			get{return _codeType;}
			set{_codeType = value;}
		}

		[Category("Data") ,
		Bindable(true) ,
		DefaultValue("5") ,
		Description("Length (number of characters) of code rendered on image. Default value is 4.")]
		public int CodeLength
		{
			get{return _codeLength;}
			set{_codeLength = value;}
		}

		[Category("Data") ,
		Bindable(true) ,
		DefaultValue("")]
		public Size ImageSize
		{
			get{return _imageSize;}
			set{_imageSize = value;}
		}
		#endregion

		#region Public Methods
		/// <summary>
		/// Must run before this request's OnPreRender, which overwrites the image ID in view state.
		/// The raw input is hashed, so matching is case sensitive. A missing or expired entry makes
		/// Remove return null, which never equals a Base64 hash, giving false.
		/// </summary>
		public bool Validate(string code)
		{
			string hashedCode = CalculateHash(code);
			//the code's hash stays on the server and serves one try
			string storedHashedCode = (string)this.Page.Cache.Remove(KeyCode + ViewState[KeyImageID]);
			if(hashedCode == storedHashedCode)
				return true;
			else
				return false;
		}
		#endregion

		#region Protected Methods
		protected override void Render(System.Web.UI.HtmlTextWriter output)
		{
			// With no HTTP context, as on a design surface, it shows the assembly name instead of
			// an image.
			if(System.Web.HttpContext.Current != null)
			{
				string imageId = (string) ViewState[KeyImageID];
				string fullImg = string.Format("<img src=\"TalmerelCaptchaImage.aspx?imageID={0}&imageType={1}\">" , imageId , _format.ToString());
				output.Write(fullImg);
				return;
			}
			else
			{
				string FullAsmName = Assembly.GetExecutingAssembly().FullName;
				// Cuts the full name just before the ", " preceding "Culture", leaving the name
				// and version.
				string AsmName = FullAsmName.Substring(0 , FullAsmName.IndexOf("Culture") - 2);
				output.Write("<font size=3>");
				output.Write(AsmName);
				output.Write("</font>");
			}
		}

		protected override void OnPreRender(EventArgs e)
		{
			base.OnPreRender (e);

			//Code banerini oluştur
			string StrCode = GenerateRandomCode();
			// The plain code is kept in this field, while only its hash goes to the cache for
			// Validate.
			_code = StrCode;

			string hashedCode = CalculateHash(StrCode);

			ImageGenerator imgBuilder = new ImageGenerator(StrCode , this.TextStyle , _imageSize);
			MemoryStream memStream = new MemoryStream();
			imgBuilder.Image.Save(memStream, _format);
			imgBuilder.Image.Dispose();

			Guid imgGUID = System.Guid.NewGuid();
			try
			{
				// The image lives as long as the session timeout; reading Session throws when no
				// session is available, and the catch then uses 20 minutes.
				this.Page.Cache.Add(imgGUID.ToString() , 
					memStream , null , DateTime.Now.AddMinutes(System.Web.HttpContext.Current.Session.Timeout) , TimeSpan.Zero , CacheItemPriority.High , null);
			}
			catch
			{
				this.Page.Cache.Add(imgGUID.ToString(),memStream , null , DateTime.Now.AddMinutes(20) , TimeSpan.Zero , CacheItemPriority.High,null);
			}

			ViewState[KeyImageID] = imgGUID.ToString();
			// The hash key pairs with the GUID in view state, so a postback finds the hash for the
			// image it was shown.
			this.Page.Cache.Add(KeyCode + imgGUID , hashedCode , null , DateTime.Now.AddMinutes(20) , TimeSpan.Zero , CacheItemPriority.High , null);
		}
		#endregion

		#region Code Builder Methods
		private string GenerateRandomCode()
		{
			// Zero is not in the numeric set.
			string Numeric  = "123456789";
			string Alpha    = "ABCDEFGHIJKLMNOPQRSTUVWXYZ";
			string codePerm = string.Empty;
			string codeReal = string.Empty;

			switch(_codeType)
			{
				case CodeTypeEnum.Numeric      : codePerm = Numeric; break;
				case CodeTypeEnum.Alpha        : codePerm = Alpha; break;
				case CodeTypeEnum.AlphaNumeric : codePerm = Alpha + Numeric; break;
			}

			RandomNumberGenerator RndChar = RandomNumberGenerator.Create();
			byte[] randomBytes = new byte[4];
			for(int i = 0; i < _codeLength; i++)
			{
				RndChar.GetBytes(randomBytes);
				// Each character uses a fresh 32-bit random value reduced modulo the set size. For
				// example, AlphaNumeric has 35 characters, so the index is value % 35.
				int PicChar = (int)(BitConverter.ToUInt32(randomBytes , 0) % (uint)codePerm.Length);
				codeReal += codePerm[PicChar];
			}

			return codeReal;
		}

		private string CalculateHash(string source)
		{
			SHA256Managed sha = new SHA256Managed();
			// Generated codes are plain ASCII, so ASCII bytes hash them unchanged.
			byte[] hashedBytes = sha.ComputeHash(ASCIIEncoding.ASCII.GetBytes(source));
			sha = null;
			return Convert.ToBase64String(hashedBytes);
		}

		internal static void DrawImage(HttpContext context)
		{
			try
			{
				context.Response.Clear();
				string imgType  = context.Request.QueryString["imageType"];
				// The query value is used as given; the default Jpeg format yields "image/Jpeg".
				context.Response.ContentType = (imgType == "wav") ? "audio/wav" : "image/" + imgType;
				string imgID    = context.Request.QueryString["imageID"];

				object newImg = context.Cache.Get(imgID);
				MemoryStream memImage = newImg as MemoryStream;
				// Removing the entry means each image URL serves the picture once.
				context.Cache.Remove(imgID);
				// An unknown or already served ID gives null here; the resulting exception is
				// caught below, leaving the cleared response empty.
				memImage.WriteTo(context.Response.OutputStream);
			}
			catch
			{
			}
		}
		#endregion
	}
}
