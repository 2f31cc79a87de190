#region ÃüÃû¿Õ¼ä

using System;
using System.IO;
using System.Web;
using System.Text;
using System.Data;
using System.Linq;
using System.Drawing;
using System.Globalization;
using System.CodeDom.Compiler;
using System.Net.NetworkInformation;
using System.Runtime.InteropServices;
using System.Collections.Generic;
using System.Net;
using System.Windows.Forms;
using System.Diagnostics;
using System.Security.Cryptography;
using System.Reflection;
using System.Xml.Linq;
using System.Xml;
using System.Xml.Serialization;
using System.Resources;
using System.ComponentModel;
using Newtonsoft.Json;
using Pin.WinForm;
using Newtonsoft.Json.Linq;
using System.Runtime.CompilerServices;
#endregion


namespace IxdaFen
{
	public class BzHttpService
	{
		public delegate object ResponseEventHandler(string method, string msg);

		public delegate void LogEventHandler(string msg);

		private HttpListener httpobj;

		public event ResponseEventHandler ResponseEvent;

		public event LogEventHandler LogEvent;

		public void Close()
		{
			httpobj.Close();
		}

		public void Init()
		{
			if (FrameConfig.ServicePort != 0)
			{
				BzHardware.GetLocalIp();
				httpobj = new HttpListener();
				string text = $"http://127.0.0.1:{FrameConfig.ServicePort}/";
				httpobj.Prefixes.Add(text);
				httpobj.Start();
				httpobj.BeginGetContext(Result, null);
				LogEvent("服务端初始化完毕" + text);
			}
		}

		private void Result(IAsyncResult ar)
		{
			if (httpobj.IsListening)
			{
				httpobj.BeginGetContext(Result, null);
				HttpListenerContext httpListenerContext = httpobj.EndGetContext(ar);
				HttpListenerRequest request = httpListenerContext.Request;
				HttpListenerResponse response = httpListenerContext.Response;
				// only this machine's pages may call the service and read its answer
				string origin = request.Headers["Origin"];
				if (origin != null && !(Uri.TryCreate(origin, UriKind.Absolute, out Uri from) && from.IsLoopback))
				{
					response.StatusCode = 403;
					response.Close();
					return;
				}
				if (origin != null)
				{
					httpListenerContext.Response.AppendHeader("Access-Control-Allow-Origin", origin);
				}
				httpListenerContext.Response.AppendHeader("Access-Control-Allow-Headers", "Origin, X-Requested-With, Content-Type, Accept");
				httpListenerContext.Response.AppendHeader("Access-Control-Allow-Method", "GET, POST, PUT, DELETE, OPTIONS");
				httpListenerContext.Response.ContentType = "text/plain;charset=UTF-8";
				httpListenerContext.Response.AddHeader("Content-type", "text/plain");
				httpListenerContext.Response.ContentEncoding = Encoding.UTF8;
				string value = null;
				if (request.HttpMethod == "OPTIONS")
				{
					value = BzJObject.AddJProperty(BzJObject.AddJProperty(BzJObject.AddJProperty(new JObject(), "Status", 0), "Data", ""), "ErrorMessage", "").ToString();
				}
				else if (request.HttpMethod == "POST" && request.InputStream != null)
				{
					object obj = HandleRequest(request, response);
					if (response.StatusCode == 500)
					{
						response.StatusCode = 200;
						response.StatusDescription = "200";
						value = BzJObject.AddJProperty(BzJObject.AddJProperty(BzJObject.AddJProperty(new JObject(), "Status", 500), "Data", ""), "ErrorMessage", obj.ToString()).ToString();
					}
					else
					{
						value = BzJObject.AddJProperty(BzJObject.AddJProperty(BzJObject.AddJProperty(new JObject(), "Status", 0), "Data", obj), "ErrorMessage", "").ToString();
					}
				}
				else
				{
					value = BzJObject.AddJProperty(BzJObject.AddJProperty(BzJObject.AddJProperty(new JObject(), "Status", 500), "Data", "不是post请求或者传过来的数据为空"), "ErrorMessage", "").ToString();
				}
				byte[] bytes = Encoding.UTF8.GetBytes(value);
				try
				{
					using (Stream stream = response.OutputStream)
					{
						stream.Write(bytes, 0, bytes.Length);
					}
				}
				catch (Exception ex2)
				{
					LogEvent("网络出现错误：" + ex2.Message);
				}
			}
		}

		private object HandleRequest(HttpListenerRequest request, HttpListenerResponse response)
		{
			try
			{
				List<byte> list = new List<byte>();
				byte[] array = new byte[2048];
				int num = 0;
				int num2;
				do
				{
					num2 = request.InputStream.Read(array, 0, array.Length);
					num += num2;
					list.AddRange(array.Take(num2));
				}
				while (num2 != 0);
				string @string = Encoding.UTF8.GetString(list.ToArray(), 0, num);
				string text = HttpUtility.ParseQueryString(request.Url.Query).Get("method");
				object result = ResponseEvent(text, @string);
				response.StatusDescription = "200";
				response.StatusCode = 200;
				return result;
			}
			catch (Exception ex)
			{
				response.StatusDescription = "500";
				response.StatusCode = 500;
				return ex.Message;
			}
		}
	}
}
namespace IxdaFen.Properties
{
	[GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
	[DebuggerNonUserCode]
	internal class Resources
	{
		private static ResourceManager resourceMan;

		private static CultureInfo resourceCulture;

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static ResourceManager ResourceManager
		{
			get
			{
				if (resourceMan == null)
				{
					resourceMan = new ResourceManager("IxdaFen.Properties.Resources", typeof(Resources).Assembly);
				}
				return resourceMan;
			}
		}

		[EditorBrowsable(EditorBrowsableState.Advanced)]
		internal static CultureInfo Culture
		{
			get
			{
				return resourceCulture;
			}
			set
			{
				resourceCulture = value;
			}
		}

		internal static Bitmap chromium_256 => (Bitmap)ResourceManager.GetObject("chromium_256", resourceCulture);

		internal static Bitmap nav_left_green => (Bitmap)ResourceManager.GetObject("nav_left_green", resourceCulture);

		internal static Bitmap nav_plain_green => (Bitmap)ResourceManager.GetObject("nav_plain_green", resourceCulture);

		internal static Bitmap nav_plain_red => (Bitmap)ResourceManager.GetObject("nav_plain_red", resourceCulture);

		internal static Bitmap nav_right_green => (Bitmap)ResourceManager.GetObject("nav_right_green", resourceCulture);

		internal Resources()
		{
		}
	}
}
namespace IxdaFen.SystemConfig
{
	public class AutoUpgrade
	{
		private string UpgradeFile
		{
			get;
			set;
		}

		private string FilePath
		{
			get;
			set;
		}

		public void CheckVersion()
		{
			if (FrameConfig.ShowTool)
			{
				return;
			}
			try
			{
				DoCheckVersion();
			}
			catch (Exception ex)
			{
				BzMsg.ShowMsg(ex.Message);
			}
		}

		private void DoCheckVersion()
		{
			TextReader input = new StringReader(File.ReadAllText(Path.Combine(Application.StartupPath, "UpgradeConfig.xml")));
			XDocument xDocument = XDocument.Load(XmlReader.Create(input));
			string value = xDocument.Elements("root").Elements("AppCode").First()
				.Value;
			string value2 = xDocument.Elements("root").Elements("UpgradeUrl").First()
				.Value;
			if (!string.IsNullOrEmpty(value2) && !(value2 == "\n"))
			{
				string text = Application.StartupPath + "\\WebConfig.json";
				if (!File.Exists(text))
				{
					File.Create(text).Close();
					JObject jObject = new JObject();
					jObject.Add("AppWebId", 0);
					jObject.Add("AppCode", value);
					BzJson.WriteJson(text, jObject);
				}
				JObject jObject2 = BzJson.ReadJson(text);
				jObject2["AppCode"] = value;
				string json = HttpSend.PostJSON(value2, jObject2.ToString());
				VersionVo versionVo = JsonConvert.DeserializeObject<VersionVo>(JObject.Parse(json)["Data"].ToString());
				string name = Assembly.GetExecutingAssembly().GetName().Version.ToString();
				if (VersionNumber(versionVo.Version) > VersionNumber(name))
				{
					Process process = new Process();
					process.StartInfo.FileName = "HFUpgrade.exe";
					process.StartInfo.Arguments = $"{versionVo.AppFileName} {versionVo.UpgradeZipName} {versionVo.DownUrl}";
					Directory.SetCurrentDirectory(Application.StartupPath);
					process.Start();
					Application.Exit();
					return;
				}
				if (versionVo.WebVersion.Id != 0)
				{
					UpgradeFile = versionVo.WebVersion.OssPath;
					if (!string.IsNullOrEmpty(UpgradeFile))
					{
						Uri uri = new Uri(UpgradeFile);
						FilePath = Application.StartupPath + "\\" + Path.GetFileName(HttpUtility.UrlDecode(uri.Segments.Last()));
						if (DownFile(UpgradeFile))
						{
							JObject jObject3 = new JObject();
							jObject3.Add("AppWebId", versionVo.WebVersion.AppWebId);
							Finish();
							BzJson.WriteJson(text, jObject3);
						}
					}
					else
					{
						JObject jObject4 = new JObject();
						jObject4.Add("AppWebId", versionVo.WebVersion.AppWebId);
						BzJson.WriteJson(text, jObject4);
					}
				}
			}
		}

		private long VersionNumber(string strVersion)
		{
			string[] array = strVersion.Split('.');
			string text = "";
			string[] array2 = array;
			foreach (string text2 in array2)
			{
				text += text2.PadLeft(4, '0');
			}
			return long.Parse(text);
		}

		private bool DownFile(string Url)
		{
			BinaryReader binaryReader = null;
			BinaryWriter binaryWriter = null;
			try
			{
				HttpWebRequest httpWebRequest = (HttpWebRequest)WebRequest.Create(Url);
				httpWebRequest.CookieContainer = new CookieContainer();
				HttpWebResponse httpWebResponse = (HttpWebResponse)httpWebRequest.GetResponse();
				_ = httpWebResponse.ContentLength;
				FileStream output = new FileStream(FilePath, FileMode.Create);
				binaryReader = new BinaryReader(httpWebResponse.GetResponseStream());
				binaryWriter = new BinaryWriter(output);
				int num = 1024;
				int num2 = 0;
				byte[] array = new byte[num - 1 + 1];
				int num3 = 0;
				int num4 = 0;
				num2 = binaryReader.Read(array, 0, array.Length);
				while (num2 > 0)
				{
					num4 += num2;
					num3 += num2;
					binaryWriter.Write(array, 0, num2);
					num2 = binaryReader.Read(array, 0, array.Length);
					Application.DoEvents();
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message + Url);
				return false;
			}
			finally
			{
				if (binaryWriter != null)
				{
					binaryWriter.Close();
				}
				if (binaryReader != null)
				{
					binaryReader.Close();
				}
			}
			return true;
		}

		private void Finish()
		{
			string text = Application.StartupPath + "\\temppage";
			SharpZipLibHelper.ExtractZipFile(FilePath, text, "<zip-password>");
			using (FileStream fs = new FileStream(Application.StartupPath + "\\temppage\\remove.log", FileMode.Open))
			{
				using (StreamReader streamReader = new StreamReader(fs, Encoding.UTF8))
				{
					while (!streamReader.EndOfStream)
					{
						string text2 = streamReader.ReadLine();
						if (text2 == "*")
						{
							DeleteDirectoryFiles(Application.StartupPath + "\\page", true);
							continue;
						}
						string text3 = Application.StartupPath + "\\page" + text2;
						if (IsInsideDirectory(Application.StartupPath + "\\page", text3))
						{
							File.Delete(text3);
						}
					}
				}
			}
			string text4 = Application.StartupPath + "\\page";
			MoveFiles(text, text4, overWrite: true, moveSubDir: true);
			File.Delete(FilePath);
		}

		private static bool IsInsideDirectory(string baseDir, string path)
		{
			string root = Path.GetFullPath(baseDir).TrimEnd('\\', '/') + Path.DirectorySeparatorChar;
			return Path.GetFullPath(path).StartsWith(root, StringComparison.OrdinalIgnoreCase);
		}

		private static void WriteStrToTxtFile(string FilePath, string WriteStr, FileMode FileModes)
		{
			File.WriteAllText(FilePath, WriteStr, Encoding.GetEncoding("utf-8"));
		}

		private void MoveFiles(string sourceDir, string targetDir, bool overWrite, bool moveSubDir)
		{
			string[] files = Directory.GetFiles(sourceDir);
			foreach (string text in files)
			{
				string text2 = Path.Combine(targetDir, Path.GetFileName(text));
				if (File.Exists(text2))
				{
					if (overWrite)
					{
						File.SetAttributes(text2, FileAttributes.Normal);
						File.Delete(text2);
						FileMove(text, text2);
					}
				}
				else
				{
					FileMove(text, text2);
				}
			}
			if (!moveSubDir)
			{
				return;
			}
			string[] directories = Directory.GetDirectories(sourceDir);
			foreach (string s in directories)
			{
				string text3 = Path.Combine(targetDir, Path.GetFileName(s));
				if (!Directory.Exists(text3))
				{
					Directory.CreateDirectory(text3);
				}
				MoveFiles(s, text3, overWrite, moveSubDir: true);
			}
		}

		private void DeleteDirectoryFiles(string TargetDir, bool delSubDir)
		{
			string[] files = Directory.GetFiles(TargetDir);
			foreach (string text in files)
			{
				File.SetAttributes(text, FileAttributes.Normal);
				if (Path.GetFileName(text) != "remove.log")
				{
					File.Delete(text);
				}
			}
			if (!delSubDir)
			{
				return;
			}
			DirectoryInfo directoryInfo = new DirectoryInfo(TargetDir);
			DirectoryInfo[] directories = directoryInfo.GetDirectories();
			foreach (DirectoryInfo directoryInfo2 in directories)
			{
				DeleteDirectoryFiles(directoryInfo2.FullName, delSubDir: true);
				directoryInfo2.Delete(recursive: true);
			}
		}

		private void FileMove(string sourceFileName, string targetFileName)
		{
			File.Move(sourceFileName, targetFileName);
		}

		private string byteToHexStr(byte[] bytes)
		{
			StringBuilder stringBuilder = new StringBuilder();
			if (bytes != null)
			{
				for (int i = 0; i < bytes.Length; i++)
				{
					stringBuilder.Append(bytes[i].ToString("X2"));
				}
			}
			return stringBuilder.ToString();
		}
	}
	public class VersionVo
	{
		public int Id
		{
			get;
			set;
		}

		public string AppCode
		{
			get;
			set;
		}

		public string AppName
		{
			get;
			set;
		}

		public string AppFileName
		{
			get;
			set;
		}

		public string UpgradeZipName
		{
			get;
			set;
		}

		public int VersionNumber
		{
			get;
			set;
		}

		public string Version
		{
			get;
			set;
		}

		public string Content
		{
			get;
			set;
		}

		public string DownUrl
		{
			get;
			set;
		}

		public string UpgradeUrl
		{
			get;
			set;
		}

		public byte UpdateType
		{
			get;
			set;
		}

		public int AppIcon
		{
			get;
			set;
		}

		public WebVersionVo WebVersion
		{
			get;
			set;
		}

		public VersionVo()
		{
		}
	}
	public class WebVersionVo
	{
		public int Id
		{
			get;
			set;
		}

		public int AppWebId
		{
			get;
			set;
		}

		public int FromVersion
		{
			get;
			set;
		}

		public string OssPath
		{
			get;
			set;
		}

		public byte UpdateType
		{
			get;
			set;
		}

		public WebVersionVo()
		{
		}
	}
}
