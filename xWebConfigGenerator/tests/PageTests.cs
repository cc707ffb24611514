using System;
using System.Configuration;
using System.IO;
using System.Net.Http;
using Xunit;

namespace xWebConfigGenerator.Tests
{
	// Through the running host that the README's test command starts (xWebConfigGenerator/start.sh).
	public class PageTests
	{
		/// <summary>
		/// One client serves every request in the class, and each request may wait up to three
		/// minutes.
		/// </summary>
		private static readonly HttpClient client = new HttpClient { Timeout = TimeSpan.FromMinutes(3) };

		private static string Download(string query)
		{
			// Blocking on .Result keeps the test synchronous, and an exception from the request
			// fails the test.
			HttpResponseMessage response = client.GetAsync("http://127.0.0.1:8080/Default.aspx?" + query).Result;
			Assert.Equal(ConfigurationManager.AppSettings["DOWNLOAD_CONTENT_TYPE"], response.Content.Headers.ContentType.MediaType);
			Assert.Equal("attachment; filename=" + ConfigurationManager.AppSettings["DOWNLOAD_FILE_NAME"], response.Content.Headers.ContentDisposition.ToString());
			// Removing \r lets the expected strings use \n only, whatever line endings the host
			// writes.
			return response.Content.ReadAsStringAsync().Result.Replace("\r", "");
		}

		// Web.config sets ALLOW_USER_FROM_URL=0, which must not blank a matched account's own values.
		[Fact]
		public void KnownAccountDownloadsTheFilledTemplate()
		{
			Assert.Equal(
				"\\Accounts\\Account_0\\Enabled=1\n\\Accounts\\Account_0\\Username=alice\n\\Accounts\\Account_0\\AuthUsername=alice01\n" +
				"\\Accounts\\Account_0\\DisplayName=alice\n\\Accounts\\Account_0\\Password=secret\n" +
				"\\Settings\\Language=en\n\\Settings\\AutoAnswer=0\n\\Settings\\CheckUpdates=0\n",
				Download("user=alice&pwd=secret"));
		}

		[Fact]
		public void SessionIdPicksTheAccountWithoutPassword()
		{
			// The name and password do not match here, yet the session ID alone must select
			// alice's account and fill in her stored password.
			Assert.Contains("\\Accounts\\Account_0\\Password=secret\n", Download("user=someone&sessionID=S-ALICE"));
		}

		[Theory]
		[InlineData("user=carol&pwd=secret")]
		[InlineData("user=bob&pwd=hunter")]
		public void NoMatchingActiveAccountLeavesTheAccountEmpty(string query)
		{
			// With no active account found, the template keys are still written but their values
			// are left empty.
			string body = Download(query);
			Assert.Contains("\\Accounts\\Account_0\\Username=\n", body);
			Assert.Contains("\\Accounts\\Account_0\\Password=\n", body);
		}

		[Fact]
		public void EncryptedValueDecryptsBack()
		{
			cls_Helpers helpers = new cls_Helpers();
			string salt = ConfigurationManager.AppSettings["SALT_DECRYPT_KEY"];
			string encrypted = helpers.xwcg_EncryptString("alice", salt);
			Assert.NotEqual("alice", encrypted);
			// Escaping the encrypted text must leave it unchanged, so it can go into a URL as it
			// is.
			Assert.Equal(Uri.EscapeDataString(encrypted), encrypted);
			Assert.Equal("alice", helpers.xwcg_DecryptString(encrypted, salt));
			// Input that is not hex decrypts to an empty string instead of throwing.
			Assert.Equal("", helpers.xwcg_DecryptString("not hex", salt));
		}

		[Fact]
		public void KeyBufferGrowsForLargeResultsAndIsNullWithoutTemplate()
		{
			cls_Helpers helpers = new cls_Helpers();
			string template = Path.GetTempFileName();
			File.WriteAllText(template, "a=1\n");
			string large = "b=" + new string('x', 70000);
			// The pipe-separated pairs replace a=1 with a=2 and append a b line of 70000
			// characters. The returned bytes, read as UTF-8, must hold both lines in full.
			Assert.Equal("a=2\n" + large + "\n", System.Text.Encoding.UTF8.GetString(helpers.xwcg_GetKeyBuffer(template, "a=2|" + large)));
			File.Delete(template);
			// Once the template file is gone, the method gives null rather than throwing.
			Assert.Null(helpers.xwcg_GetKeyBuffer(template, "a=2"));
		}
	}
}
