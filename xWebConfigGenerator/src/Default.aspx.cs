/*
 * Builds a per-account configuration file from query-string values and sends it to the client as a
 * download. The constructor reads the file paths, download headers and on/off switches from
 * appSettings. Page_Load can decrypt the five query values through cls_Helpers. GetParameters then
 * reads the param values and looks for a matching account in the params XML file, and
 * ReplaceAccountValues rewrites the account lines into one pipe-joined string. cls_Helpers
 * combines that string with the template file into a byte buffer and writes the buffer to the
 * response. If the buffer is null or empty, no download is sent.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Xml;
using Microsoft.VisualBasic;

namespace xWebConfigGenerator
{
	public class WebConfigGeneratorPage : System.Web.UI.Page
	{
		#region Designer Generated Code

		private object designerPlaceholderDeclaration;

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		[System.Diagnostics.DebuggerStepThrough]
		private void InitializeComponent()
		{    

		}
		#endregion
		#region Váltózók
		private cls_Helpers helpers;

		/// <summary>
		/// Read once per page instance in the constructor. The switch settings count as on only
		/// when they equal "1" exactly, so a missing key (null) or any other value means off.
		/// </summary>
		private string _TemplateFilePath;
		private string _ParamsFilePath;
		private string _DownloadContentType;
		private string _DownloadFileName;
		private string _AllowUserFromURL;
		private string _SetUserOnInvalid;
		private string _UseCryptedParams;
		private string _SaltDecryptKey;

		#endregion
		#region Konstruktor

		/// <summary>
		/// Load and Init are attached here by hand, so Page_Load and Page_Init run through these
		/// handlers.
		/// </summary>
		public WebConfigGeneratorPage()
		{
			base.Load += new System.EventHandler(this.Page_Load);
			base.Init += new System.EventHandler(this.Page_Init);
			this.helpers = new cls_Helpers();
			_TemplateFilePath = System.Configuration.ConfigurationSettings.AppSettings["TEMPLATE_FILE_PATH"];
			_ParamsFilePath = System.Configuration.ConfigurationSettings.AppSettings["PARAMS_FILE_PATH"];
			_DownloadContentType = System.Configuration.ConfigurationSettings.AppSettings["DOWNLOAD_CONTENT_TYPE"];
			_DownloadFileName = System.Configuration.ConfigurationSettings.AppSettings["DOWNLOAD_FILE_NAME"];
			_AllowUserFromURL = System.Configuration.ConfigurationSettings.AppSettings["ALLOW_USER_FROM_URL"];
			_SetUserOnInvalid = System.Configuration.ConfigurationSettings.AppSettings["SET_USER_ON_INVALID"];
			_UseCryptedParams = System.Configuration.ConfigurationSettings.AppSettings["USE_CRYPTED_PARAMS"];
			_SaltDecryptKey = System.Configuration.ConfigurationSettings.AppSettings["SALT_DECRYPT_KEY"];
		}

		#endregion
		#region Konstansok

		/// <summary>
		/// These prefixes mark the account lines among the param values. ReplaceAccountValues keeps
		/// the leading prefix and replaces the rest, so "\Accounts\Account_0\Username=old" becomes
		/// the prefix plus the resolved user name. Each prefix includes the backslash before its
		/// key, so the Username prefix never matches an AuthUsername line.
		/// </summary>
		private const string pEnabled = "\\Accounts\\Account_0\\Enabled=";
		private const string pUsername = "\\Accounts\\Account_0\\Username=";
		private const string pAuthUsername = "\\Accounts\\Account_0\\AuthUsername=";
		private const string pDisplayName = "\\Accounts\\Account_0\\DisplayName=";
		private const string pPassword = "\\Accounts\\Account_0\\Password=";

		#endregion
		#region Eseménykezelők (Events)

		private void Page_Init(object sender, System.EventArgs e)
		{
			InitializeComponent();
		}

		private void Page_Load(object sender, System.EventArgs e)
		{
			byte[] bufKEY = null;

			// A query key that is absent gives null, and StrComp treats null like an empty string
			// in every later check.
			string reqUSER = Request.QueryString["user"];
			string reqAUTH = Request.QueryString["auth"];
			string reqDISPLAY = Request.QueryString["display"];
			string reqPWD = Request.QueryString["pwd"];
			string reqSESSIONID = Request.QueryString["sessionID"];

			string AllParams;

			// xwcg_DecryptString returns "" when the native call reports failure, so a value that
			// does not decrypt ends up empty.
			if (Strings.StrComp(_UseCryptedParams, "1", CompareMethod.Binary) == 0) {
				reqUSER = helpers.xwcg_DecryptString(reqUSER, _SaltDecryptKey);
				reqAUTH = helpers.xwcg_DecryptString(reqAUTH, _SaltDecryptKey);
				reqDISPLAY = helpers.xwcg_DecryptString(reqDISPLAY, _SaltDecryptKey);
				reqPWD = helpers.xwcg_DecryptString(reqPWD, _SaltDecryptKey);
				reqSESSIONID = helpers.xwcg_DecryptString(reqSESSIONID, _SaltDecryptKey);
			}

			// create parameters
			AllParams = GetParameters(reqUSER, reqAUTH, reqDISPLAY, reqPWD, reqSESSIONID);

			// Returns null when the native call reports an invalid result.
			bufKEY = helpers.xwcg_GetKeyBuffer(_TemplateFilePath, AllParams);

			if (bufKEY != null && bufKEY.Length > 0) {
				// DownloadKey_BYTE takes the page by ref, so a local variable is passed instead of
				// the property.
				System.Web.UI.Page thePage = this.Page;
				helpers.DownloadKey_BYTE(ref thePage, bufKEY, _DownloadContentType, _DownloadFileName);
			}
		}

		#endregion
		#region Eljárások (Procedures)

		/// <summary>
		/// Makes two passes over the params XML file. The first collects the value of each
		/// xwcg_param element whose enabled attribute is "1" and whose value is non-empty, keeping
		/// document order. The second pass runs only when a user name was supplied and stops at the
		/// first matching xwcg_account.
		/// </summary>
		private string GetParameters(string reqUSER, string reqAUTH, string reqDISPLAY, string reqPWD, string reqSESSIONID)
		{
			bool FoundValidUser;
			string reqEnabled, reqconfUSER, reqconfAUTH, reqconfDISPLAY, reqconfPWD;
			ArrayList aryParam = new ArrayList();

			System.Xml.XmlTextReader xw;

			xw = new System.Xml.XmlTextReader(_ParamsFilePath);
			// With no resolver set, the reader does not fetch external resources that the XML
			// refers to.
			xw.XmlResolver = null;

			while (xw.Read()) {
				if (Strings.StrComp(xw.Name, "xwcg_param", CompareMethod.Binary) == 0) {
					if (Strings.StrComp(xw.GetAttribute("enabled"), "1", CompareMethod.Binary) == 0) {
						string item = xw.GetAttribute("value");

						// StrComp(item, "") > 0 means the value is non-empty; a missing attribute
						// (null) is skipped.
						if (Strings.StrComp(item, "", CompareMethod.Binary) > 0) aryParam.Add(item);
					}
				}
			}

			xw.Close();

			FoundValidUser = false;
			reqEnabled = "";
			reqconfUSER = "";
			reqconfAUTH = "";
			reqconfDISPLAY = "";
			reqconfPWD = "";

			// A request that carries only a sessionID and no user never reaches the account
			// search, so it never matches.
			if (Strings.StrComp(reqUSER, "", CompareMethod.Binary) > 0) {
				xw = new System.Xml.XmlTextReader(_ParamsFilePath);
				xw.XmlResolver = null;

				while (xw.Read()) {
					if (Strings.StrComp(xw.Name, "xwcg_account", CompareMethod.Binary) == 0) {
						string conf_active = xw.GetAttribute("active");
						string conf_username = xw.GetAttribute("username");
						string conf_authUsername = xw.GetAttribute("authUsername");
						string conf_displayName = xw.GetAttribute("displayName");
						string conf_password = xw.GetAttribute("password");
						string conf_sessionID = xw.GetAttribute("sessionID");

						// An account matches in one of two ways. The first is a non-empty
						// sessionID equal to the account's sessionID, with active and password
						// ignored. The second is an active account whose non-empty username and
						// password equal user and pwd. For example, user=a with pwd=x matches
						// active="1" username="a" password="x".
						if (((Strings.StrComp(reqSESSIONID, "", CompareMethod.Binary) > 0 & Strings.StrComp(reqSESSIONID, conf_sessionID, CompareMethod.Binary) == 0) | (Strings.StrComp(conf_active, "1", CompareMethod.Binary) == 0 & Strings.StrComp(conf_username, "", CompareMethod.Binary) > 0 & Strings.StrComp(conf_username, reqUSER, CompareMethod.Binary) == 0 & Strings.StrComp(conf_password, reqPWD, CompareMethod.Binary) == 0))) {
							FoundValidUser = true;
							reqEnabled = "1";
							reqconfUSER = conf_username;
							reqconfAUTH = conf_authUsername;
							// Non-empty auth and display values from the query override the
							// account's values. An empty display falls back to the account's
							// username rather than its displayName.
							if (Strings.StrComp(reqAUTH, "", CompareMethod.Binary) > 0) reqconfAUTH = reqAUTH;
							reqconfDISPLAY = conf_displayName;
							if (Strings.StrComp(reqDISPLAY, "", CompareMethod.Binary) > 0) reqconfDISPLAY = reqDISPLAY; else {
								reqconfDISPLAY = conf_username;
							}
							reqconfPWD = conf_password;

							// Only the first matching account is used.
							break;
						}
					}
				}
				xw.Close();
			} 
			
			// With SET_USER_ON_INVALID set to "1", an unmatched request passes its raw query
			// values on instead of the empty defaults.
			if (!FoundValidUser & Strings.StrComp(_SetUserOnInvalid, "1", CompareMethod.Binary) == 0) {
				reqconfUSER = reqUSER;
				reqconfAUTH = reqAUTH;
				reqconfDISPLAY = reqDISPLAY;
				reqconfPWD = reqPWD;
			}

			return ReplaceAccountValues(aryParam, FoundValidUser, reqconfUSER, reqconfAUTH, reqconfDISPLAY, reqconfPWD);
		}

		private string ReplaceAccountValues(ArrayList @params, bool FoundValidUser, string Username, string AuthUsername, string DisplayName, string Password)
		{
			string SourceLine, cpLine;
			
			// An unmatched request keeps Username but has auth, display and password blanked
			// unless ALLOW_USER_FROM_URL is "1".
			if (!FoundValidUser & Strings.StrComp(_AllowUserFromURL, "1", CompareMethod.Binary) != 0) {
				AuthUsername = "";
				DisplayName = "";
				Password = "";
			}

			SourceLine = "";
			// Items are joined with "|", and the separator goes before every item except the
			// first. For example, with a match, ["a=1", "\Accounts\Account_0\Enabled=x"] gives
			// "a=1|\Accounts\Account_0\Enabled=1".
			foreach (string paramLine in @params) {
				cpLine = paramLine;
				if (Strings.StrComp(SourceLine, "", CompareMethod.Binary) > 0) SourceLine += "|";
				if (cpLine.IndexOf(pEnabled) > - 1) {
					SourceLine += cpLine.Substring(0, pEnabled.Length) + (FoundValidUser ? "1" : "0");
				} else if (cpLine.IndexOf(pUsername) > - 1) {
					SourceLine += cpLine.Substring(0, pUsername.Length) + Username;
				} else if (cpLine.IndexOf(pAuthUsername) > - 1) {
					SourceLine += cpLine.Substring(0, pAuthUsername.Length) + AuthUsername;
				} else if (cpLine.IndexOf(pDisplayName) > - 1) {
					SourceLine += cpLine.Substring(0, pDisplayName.Length) + DisplayName;
				} else if (cpLine.IndexOf(pPassword) > - 1) {
					SourceLine += cpLine.Substring(0, pPassword.Length) + Password;
				} else {
					SourceLine += cpLine;
				}
			}

			return SourceLine;
		}

		#endregion

	}
}
