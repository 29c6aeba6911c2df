// Stand-in for the HTTP library of the program's device runtime: a request and its response,
// handed on to System.Net's HttpWebRequest, which honours the http_proxy setting.
using System.IO;

namespace HTTP
{
	public class WebRequest
	{
		private string url;
		public int TimeOut = 100000;

		public WebRequest(string url)
		{
			this.url = url;
		}

		public System.Net.WebResponse GetResponse()
		{
			System.Net.WebRequest request = System.Net.WebRequest.Create(url);
			request.Timeout = TimeOut;
			return request.GetResponse();
		}
	}

	public class WebResponse
	{
		public System.Net.WebResponse Value;

		public string GetString()
		{
			using (StreamReader reader = new StreamReader(Value.GetResponseStream()))
			{
				return reader.ReadToEnd();
			}
		}

		public Stream GetStream()
		{
			return Value.GetResponseStream();
		}

		public void Close()
		{
			Value.Close();
		}
	}
}
