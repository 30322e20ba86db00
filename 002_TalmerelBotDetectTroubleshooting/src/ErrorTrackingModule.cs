using System;
using System.Web;



using System.Collections;
using System.Globalization;
using System.Text;




using Talmerel.BotDetect;


namespace Talmerel.BotDetect.Troubleshooting
{
    public class ErrorTrackingModule : IHttpModule
    {
        // collection of exception types handled by ErrorTrackingModule
        private static readonly string[] handledTypes =
            new String[]{
                            "Talmerel.BotDetect.Exceptions.CaptchaException",
                            "Talmerel.BotDetect.Exceptions.CaptchaGenerationException",
                            "Talmerel.BotDetect.Exceptions.CaptchaWebException"
                        };

        private static readonly ArrayList handledTypesList = new ArrayList(handledTypes);

        // http application object
        private HttpApplication _application = null;

        
        public void Init(HttpApplication application)
        {
            if (application == null)
            {
                throw new ArgumentNullException("application");
            }

            this._application = application;
            this.EventHandlersWireUp();
        }


        // set up additional event handlers
        private void EventHandlersWireUp()
        {
            this._application.Error += new EventHandler(this.OnErrorEvent);
            // This subscribes to an AppDomain-wide event, and Init runs once for each
            // HttpApplication instance, so the same exception can be logged once per instance that
            // subscribed.
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(OnUnhandledException);
        }


        // IHttpModule Members

        public void Dispose() 
        {
            // leave the AppDomain-wide event, so that a disposed instance logs no more
            AppDomain.CurrentDomain.UnhandledException -= new UnhandledExceptionEventHandler(OnUnhandledException);
        }


        private bool ShouldHandle(Exception ex)
        {
            bool shouldHandle = false;
            // Walks the whole InnerException chain, so a component exception wrapped by another
            // exception is still caught. A null exception yields false.
            while (ex != null)
            {
                // Types are compared by their full name and must match exactly, so subclasses of
                // these exceptions are not matched unless they are listed too.
                if (handledTypesList.Contains(ex.GetType().ToString()))
                {
                    shouldHandle = true;
                    break;
                }
                ex = ex.InnerException;
            }
            return shouldHandle;
        }


        // http application error, log the exception
        public void OnErrorEvent(object o, EventArgs args)
        {
            HttpApplication ha = (HttpApplication)o;
            // This reads _application before the null check that follows, so the check can never
            // be reached with a null object.
            HttpContext context = _application.Context;

            if (_application == null)
            {
                // should never happen
                throw new ArgumentNullException("HttpApplication");
            }

            Exception exc = _application.Server.GetLastError();

            if (ShouldHandle(exc))
            {
                string browserInformation = GetBrowserInformation(context);
                string sessionContents = GetSessionContents(context);
                ErrorLogger.Write(
                                        exc.ToString(),
                                        sessionContents,
                                        browserInformation
                                    );

                // take over the exception, prevent repeated handling
                ha.Server.ClearError();
            }
        }


        // unhandled exception event (thrown outside the web app)
        private void OnUnhandledException(object o, UnhandledExceptionEventArgs e)
        {
            // The thrown object may not be an Exception, and then exc is null; ShouldHandle
            // returns false for null, so exc.ToString() is only called on a real exception.
            Exception exc = e.ExceptionObject as Exception;
            if (ShouldHandle(exc))
            {
                // No HttpContext is available here, so only the exception text is logged, without
                // session or browser details.
                ErrorLogger.Write(exc.ToString());
            }
        }


        // return session contents
        private static string GetSessionContents(HttpContext context)
        {
            StringBuilder sessionContents = new StringBuilder();

            // append first part of log file
            sessionContents.Append("\n");
            sessionContents.Append("\n");
            sessionContents.Append("SESSION");
            sessionContents.Append("\n");
            sessionContents.Append("\n");

            // output session content strings
            if(context.Session == null)
            {
                sessionContents.Append("null");
            }
            else
            {
                sessionContents.Append("ID : ");
                sessionContents.Append(context.Session.SessionID);
                sessionContents.Append("\n");
                foreach (string key in context.Session.Keys)
                {
                    // Only keys whose names start with "LBD", ignoring case, are logged; all other
                    // session values are left out of the log.
                    if (key.ToUpper(CultureInfo.InvariantCulture).StartsWith("LBD"))
                    {
                        sessionContents.Append(key);
                        sessionContents.Append(" : ");
                        if (context.Session[key] == null)
                        {
                            sessionContents.Append("null");
                        }
                        else
                        {
                            sessionContents.Append(context.Session[key]);
                        }
                        sessionContents.Append("\n");
                    }
                }
            }

            return sessionContents.ToString();
        }


        // return browser information
        private static string GetBrowserInformation(HttpContext context)
        {
            StringBuilder browserInformation = new StringBuilder();

            // append first part of log file
            browserInformation.Append("\n");
            browserInformation.Append("\n");
            browserInformation.Append("BROWSER");
            browserInformation.Append("\n");
            browserInformation.Append("\n");

            // output browser UserAgent string
            if (context.Request == null || context.Request.UserAgent == null)
            {
                browserInformation.Append("null");
            }
            else
            {
                browserInformation.Append(context.Request.UserAgent);
            }
            browserInformation.Append("\n");

            // append last part of log file 
            browserInformation.Append("-------------------------------------------------------------------------------");
            browserInformation.Append("\n");

            return browserInformation.ToString();
        }

    } // class ErrorTrackingModule
} // namespace Talmerel.BotDetect.Troubleshooting
