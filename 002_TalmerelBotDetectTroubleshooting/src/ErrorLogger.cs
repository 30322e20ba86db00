using System;
using System.Text;

using log4net;
using log4net.Config;

namespace Talmerel.BotDetect.Troubleshooting
{
    public sealed class ErrorLogger
    {
        private static readonly ILog log = LogManager.GetLogger("ErrorLogger");


        private ErrorLogger()
        {
            // hide the constructor
        }


        static ErrorLogger()
        {
            // Runs once per AppDomain before the first Write, so log4net reads its configuration
            // from the application's config file before any entry is logged.
            XmlConfigurator.Configure();
        }


        public static void Write(params string[] values)
        {
            // The message is only built when the Error level is enabled, so with logging switched
            // off nothing is formatted.
            if (log.IsErrorEnabled)
            {
                StringBuilder sb = new StringBuilder();
                WriteFormattedParams(sb, values);
                log.Error(sb.ToString());
            }
        }


        public static StringBuilder WriteFormattedParams(StringBuilder sb, params string[] values)
        {
            if (sb == null)
            {
                throw new ArgumentNullException("string builder");
            }

            // Values are required, and an empty array counts as missing as well, because the code
            // after this point reads values[values.Length - 1].
            if (values == null || values.Length == 0)
            {
                throw new ArgumentNullException("values");
            }

            try
            {
                // Index of the last value; every value before it gets a ", " separator and the
                // last one gets none. For ("a", "", null) the output is "a, empty, null".
                int valuesCount = values.Length - 1;
                for(int i = 0; i < valuesCount; i++)
                {
                    if(values[i] != null)
                    {
                        if(values[i].Length != 0)
                        {
                            sb.Append(values[i]);
                        }
                        else
                        {
                            sb.Append("empty");
                        }
                    }
                    else
                    {
                        sb.Append("null");
                    }

                    sb.Append(", ");
                }

                if (values[valuesCount] != null)
                {
                    if (values[valuesCount].Length != 0)
                    {
                        sb.Append(values[valuesCount]);
                    }
                    else
                    {
                        sb.Append("empty");
                    }
                }
                else
                {
                    sb.Append("null");
                }
            }
            catch (Exception)
            {
                // Any exception raised while appending is swallowed here, so the caller still gets
                // the builder with whatever was appended before the failure.
            }

            return sb;
        }
    }
}
