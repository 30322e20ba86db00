/*
 * Starts a demo site through the serve script and exposes a cookie-keeping HttpClient, with
 * helpers to fetch pages, post forms and find the CAPTCHA image URL. The constructor blocks until
 * the site answers, and Dispose stops the server process.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text.RegularExpressions;
using System.Threading;

namespace Talmerel.BotDetect.Tests
{
	/// <summary>
	/// A demo site served through ./serve on a free loopback port, used as a browser would
	/// </summary>
	public sealed class DemoSite : IDisposable
	{
		private readonly Process _serve;
		public readonly HttpClient Client;
		public readonly string Folder;

		public DemoSite(string demo)
		{
			string root = AppDomain.CurrentDomain.BaseDirectory;
			// Walks up from the test output folder until it reaches the folder that holds the
			// serve script.
			while(!File.Exists(Path.Combine(root , "serve")))
				root = Path.GetDirectoryName(root);
			Folder = Path.Combine(root , demo , "src");

			// Binding port 0 lets the OS choose a free port, which is then released so the server
			// can bind it.
			TcpListener listener = new TcpListener(IPAddress.Loopback , 0);
			listener.Start();
			int port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();
			_serve = Process.Start(new ProcessStartInfo("bash" , "serve " + demo + " " + port) {WorkingDirectory = root , UseShellExecute = false});

			// The cookie container keeps the session across requests. The tests look for the
			// Chrome/120.0 user agent in the error log.
			Client = new HttpClient(new HttpClientHandler {CookieContainer = new CookieContainer()}) {BaseAddress = new Uri("http://127.0.0.1:" + port + "/")};
			Client.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64) Chrome/120.0");
			// Connection failures surface as AggregateException from .Result. Up to 119 retries,
			// 500 ms apart, allow about a minute for startup. After the last retry, or on any
			// other error, the server is stopped and the error rethrown.
			for(int attempt = 1 ; ; attempt++)
			{
				try { Get(""); return; }
				catch(AggregateException) when (attempt < 120) { Thread.Sleep(500); }
				catch { Dispose(); throw; }
			}
		}

		public string Get(string path)
		{
			return Client.GetStringAsync(path).Result;
		}

		/// <summary>
		/// Submits the page's form with its hidden fields and the given name, value pairs
		/// </summary>
		public string Post(string page , params string[] fields)
		{
			Dictionary<string , string> form = new Dictionary<string , string>();
			// Expects the hidden-field attributes in the order type, name, id, value. The given
			// fields then alternate name and value and override matching hidden fields.
			foreach(Match hidden in Regex.Matches(page , "type=\"hidden\" name=\"([^\"]*)\" id=\"[^\"]*\" value=\"([^\"]*)\""))
				form[hidden.Groups[1].Value] = hidden.Groups[2].Value;
			for(int i = 0 ; i < fields.Length ; i += 2)
				form[fields[i]] = fields[i + 1];
			return Client.PostAsync("Default.aspx" , new FormUrlEncodedContent(form)).Result.Content.ReadAsStringAsync().Result;
		}

		public static string ImageUrl(string page)
		{
			// HtmlDecode turns &amp; in the page's link back into &.
			return WebUtility.HtmlDecode(Regex.Match(page , "TalmerelCaptchaImage\\.aspx\\?[^\"]*").Value);
		}

		public void Dispose()
		{
			Process.Start("kill" , "-TERM " + _serve.Id).WaitForExit();
			_serve.WaitForExit(20000);
			Client.Dispose();
		}
	}
}
