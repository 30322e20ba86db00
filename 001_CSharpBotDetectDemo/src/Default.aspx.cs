using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using Talmerel.BotDetect;

namespace CSharpBotDetectDemo
{
    public class _Default : Page
    {
        protected Captcha SampleCaptcha;
        protected Button ValidateButton;
        protected TextBox CodeTextBox;
        protected Label MessageIncorrectLabel;
        protected Label MessageCorrectLabel;
        protected Label ErrorLabel;
        protected Button CauseErrorButton;

        protected override void OnInit(EventArgs e)
        {
            //
            // CODEGEN: This call is required by the ASP.NET Web Form Designer.
            //
            InitializeComponent();
            // InitializeComponent runs before base.OnInit so that the PreRender handler is
            // attached before the page lifecycle reaches PreRender.
            base.OnInit(e);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.PreRender += new System.EventHandler(this.Page_PreRender);
        }

        protected void Page_PreRender(object sender, EventArgs e)
        {
            //
            // This is where you put the static content when the page is first loaded,
            // e. g. when user comes from another page (is not posting back to itself).
            //
            if (!IsPostBack)
            {
                //
                // This is the case where you put the static content when the page is 
                // first loaded. This content does not change when Captcha validation postbacks happen.
                //
                ValidateButton.Text = "Validate";
                // These texts and visibilities are set only on the first load. They are assumed to
                // carry over between postbacks through view state.
                MessageCorrectLabel.Text = "Correct!";
                MessageIncorrectLabel.Text = "Incorrect!";
                MessageCorrectLabel.Visible = false;
                MessageIncorrectLabel.Visible = false;
                CauseErrorButton.Text = "Simulate error";
                ErrorLabel.Text = "An error has been generated. Please check the 'error.log' file.";
            }

            // The flag is cleared as soon as it is shown, so the error message appears on only one
            // render after the simulated error.
            if (Session["error"] != null)
            {
                ErrorLabel.Visible = true;
                MessageCorrectLabel.Visible = false;
                MessageIncorrectLabel.Visible = false;
                Session["error"] = null;
            }
            else
            {
                ErrorLabel.Visible = false;
            }

            //
            // This is the case where you put the content that changes when Captcha 
            // validation postbacks happen.
            //
            // The input text element and the button click events are rendered in all cases -
            // both when the page is loaded for the first time and when validation postbacks
            // happen.
            //
            CodeTextBox.Attributes.Add("onkeyup",
                                       "this.value = this.value.toLowerCase();");

            //
            // The real validation work.
            //
            if (IsPostBack)
            {
                // The browser lowercases input on every keyup, so the code is normalised back to
                // upper case here; for example " ab3x " becomes "AB3X" before validation.
                string captchaCode = CodeTextBox.Text.Trim().ToUpper();

                if (SampleCaptcha.Validate(captchaCode))
                {
                    //
                    // Perform your actions when the user answers the CAPTCHA response correctly.
                    //
                    MessageCorrectLabel.Visible = true;
                    MessageIncorrectLabel.Visible = false;
                }
                else
                {
                    //
                    // Perform your actions when the user answers the CAPTCHA response incorrectly.
                    //
                    MessageCorrectLabel.Visible = false;
                    MessageIncorrectLabel.Visible = true;
                }

                // The box is emptied after every check, so a previously typed code is never posted
                // again with the next image.
                CodeTextBox.Text = null;
            }
        }

        protected void CauseErrorButton_Click(object sender, EventArgs e)
        {
            // The flag has to be set before the throw, because nothing after it in this handler
            // runs. The next render of this page then shows the error label once.
            Session["error"] = true;
            throw new Talmerel.BotDetect.Exceptions.CaptchaWebException("Simulated exception");
        }
    }
}
