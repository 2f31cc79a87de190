#region 命名空间

using System;
using System.IO;
using System.Web;
using System.Text;
using System.Linq;
using System.Drawing;
using System.Globalization;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Net;
using System.Windows.Forms;
using System.Diagnostics;
using System.Reflection;
using System.Xml.Linq;
using System.Xml;
using System.Resources;
using System.ComponentModel;
using Newtonsoft.Json;
using Pin.WinForm;
using Newtonsoft.Json.Linq;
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
				string prefix = $"http://127.0.0.1:{FrameConfig.ServicePort}/";
				httpobj.Prefixes.Add(prefix);
				httpobj.Start();
				httpobj.BeginGetContext(Result, null);
				LogEvent("服务端初始化完毕" + prefix);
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
				string answer = null;
				if (request.HttpMethod == "OPTIONS")
				{
					answer = BzJObject.AddJProperty(BzJObject.AddJProperty(BzJObject.AddJProperty(new JObject(), "Status", 0), "Data", ""), "ErrorMessage", "").ToString();
				}
				else if (request.HttpMethod == "POST" && request.InputStream != null)
				{
					object result = HandleRequest(request, response);
					if (response.StatusCode == 500)
					{
						response.StatusCode = 200;
						response.StatusDescription = "200";
						answer = BzJObject.AddJProperty(BzJObject.AddJProperty(BzJObject.AddJProperty(new JObject(), "Status", 500), "Data", ""), "ErrorMessage", result.ToString()).ToString();
					}
					else
					{
						answer = BzJObject.AddJProperty(BzJObject.AddJProperty(BzJObject.AddJProperty(new JObject(), "Status", 0), "Data", result), "ErrorMessage", "").ToString();
					}
				}
				else
				{
					answer = BzJObject.AddJProperty(BzJObject.AddJProperty(BzJObject.AddJProperty(new JObject(), "Status", 500), "Data", "不是post请求或者传过来的数据为空"), "ErrorMessage", "").ToString();
				}
				byte[] bytes = Encoding.UTF8.GetBytes(answer);
				try
				{
					using (Stream stream = response.OutputStream)
					{
						stream.Write(bytes, 0, bytes.Length);
					}
				}
				catch (Exception ex)
				{
					LogEvent("网络出现错误：" + ex.Message);
				}
			}
		}

		private object HandleRequest(HttpListenerRequest request, HttpListenerResponse response)
		{
			try
			{
				List<byte> received = new List<byte>();
				byte[] buffer = new byte[2048];
				int total = 0;
				int read;
				do
				{
					read = request.InputStream.Read(buffer, 0, buffer.Length);
					total += read;
					received.AddRange(buffer.Take(read));
				}
				while (read != 0);
				string body = Encoding.UTF8.GetString(received.ToArray(), 0, total);
				string method = HttpUtility.ParseQueryString(request.Url.Query).Get("method");
				object result = ResponseEvent(method, body);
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
			string appCode = xDocument.Elements("root").Elements("AppCode").First()
				.Value;
			string upgradeUrl = xDocument.Elements("root").Elements("UpgradeUrl").First()
				.Value;
			if (!string.IsNullOrEmpty(upgradeUrl) && !(upgradeUrl == "\n"))
			{
				string webConfigPath = Application.StartupPath + "\\WebConfig.json";
				if (!File.Exists(webConfigPath))
				{
					File.Create(webConfigPath).Close();
					JObject newConfig = new JObject();
					newConfig.Add("AppWebId", 0);
					newConfig.Add("AppCode", appCode);
					BzJson.WriteJson(webConfigPath, newConfig);
				}
				JObject webConfig = BzJson.ReadJson(webConfigPath);
				webConfig["AppCode"] = appCode;
				string json = HttpSend.PostJSON(upgradeUrl, webConfig.ToString());
				VersionVo versionVo = JsonConvert.DeserializeObject<VersionVo>(JObject.Parse(json)["Data"].ToString());
				string version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
				if (VersionNumber(versionVo.Version) > VersionNumber(version))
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
							JObject installed = new JObject();
							installed.Add("AppWebId", versionVo.WebVersion.AppWebId);
							Finish();
							BzJson.WriteJson(webConfigPath, installed);
						}
					}
					else
					{
						JObject installed = new JObject();
						installed.Add("AppWebId", versionVo.WebVersion.AppWebId);
						BzJson.WriteJson(webConfigPath, installed);
					}
				}
			}
		}

		private long VersionNumber(string strVersion)
		{
			string[] parts = strVersion.Split('.');
			string digits = "";
			foreach (string part in parts)
			{
				digits += part.PadLeft(4, '0');
			}
			return long.Parse(digits);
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
				FileStream output = new FileStream(FilePath, FileMode.Create);
				binaryReader = new BinaryReader(httpWebResponse.GetResponseStream());
				binaryWriter = new BinaryWriter(output);
				int read = 0;
				byte[] buffer = new byte[1024];
				read = binaryReader.Read(buffer, 0, buffer.Length);
				while (read > 0)
				{
					binaryWriter.Write(buffer, 0, read);
					read = binaryReader.Read(buffer, 0, buffer.Length);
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
			string tempDir = Application.StartupPath + "\\temppage";
			SharpZipLibHelper.ExtractZipFile(FilePath, tempDir, "<zip-password>");
			using (FileStream fs = new FileStream(Application.StartupPath + "\\temppage\\remove.log", FileMode.Open))
			{
				using (StreamReader streamReader = new StreamReader(fs, Encoding.UTF8))
				{
					while (!streamReader.EndOfStream)
					{
						string line = streamReader.ReadLine();
						if (line == "*")
						{
							DeleteDirectoryFiles(Application.StartupPath + "\\page", true);
							continue;
						}
						string path = Application.StartupPath + "\\page" + line;
						if (IsInsideDirectory(Application.StartupPath + "\\page", path))
						{
							File.Delete(path);
						}
					}
				}
			}
			MoveFiles(tempDir, Application.StartupPath + "\\page", overWrite: true, moveSubDir: true);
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
			foreach (string file in files)
			{
				string targetFile = Path.Combine(targetDir, Path.GetFileName(file));
				if (File.Exists(targetFile))
				{
					if (overWrite)
					{
						File.SetAttributes(targetFile, FileAttributes.Normal);
						File.Delete(targetFile);
						FileMove(file, targetFile);
					}
				}
				else
				{
					FileMove(file, targetFile);
				}
			}
			if (!moveSubDir)
			{
				return;
			}
			string[] directories = Directory.GetDirectories(sourceDir);
			foreach (string s in directories)
			{
				string targetSubDir = Path.Combine(targetDir, Path.GetFileName(s));
				if (!Directory.Exists(targetSubDir))
				{
					Directory.CreateDirectory(targetSubDir);
				}
				MoveFiles(s, targetSubDir, overWrite, moveSubDir: true);
			}
		}

		private void DeleteDirectoryFiles(string TargetDir, bool delSubDir)
		{
			string[] files = Directory.GetFiles(TargetDir);
			foreach (string file in files)
			{
				File.SetAttributes(file, FileAttributes.Normal);
				if (Path.GetFileName(file) != "remove.log")
				{
					File.Delete(file);
				}
			}
			if (!delSubDir)
			{
				return;
			}
			DirectoryInfo[] directories = new DirectoryInfo(TargetDir).GetDirectories();
			foreach (DirectoryInfo subDir in directories)
			{
				DeleteDirectoryFiles(subDir.FullName, delSubDir: true);
				subDir.Delete(recursive: true);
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
