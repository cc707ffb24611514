/*
 * Wraps the native library calls and the HTTP download helpers. xwcg_GetKeyBuffer drives the
 * buffer-filling native call in a retry loop over unmanaged memory. The encrypt and decrypt
 * wrappers pass NUL-terminated strings with a fixed-size output string. DownloadKey_BYTE writes a
 * byte buffer to the page response as an attachment, and NewGUID supplies the random keys that
 * RegisterScript uses.
 */
using System;
using System.Runtime.InteropServices;
using System.Web.UI;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace xWebConfigGenerator
{
	public class cls_Helpers
	{
		public enum RegScriptTypes
		{
			RegisterClientScriptBlock = 1,
			RegisterStartupScript = 2
		}

		#region Konstruktor

		public cls_Helpers()
		{
		}

		#endregion
		#region Bitdobálgatós dll-es függvények

		/// <summary>
		/// Each pass allocates BufferSize bytes of unmanaged memory, calls the native function and
		/// frees the memory again. A result of -2 grows the size by 10239 and retries (65535, then
		/// 75774, then 86013). A result of -1 stops the loop and returns null. A positive result
		/// copies that many bytes out.
		/// </summary>
		public byte[] xwcg_GetKeyBuffer(string TemplateFilename, string AllParams)
		{
			int BufferSize = 65535;
			int knum = 0;
			bool InvalidKey;

			System.Runtime.InteropServices.GCHandle pinHandle;

			// An explicit NUL terminator is appended to each string passed to the native code.
			string inTemplateFile = TemplateFilename + "\0";
			string inParamsStr = AllParams + "\0";
			InvalidKey = false;

			byte[] outBytes=null;
			byte[] _Return=null;
			do {
				IntPtr outBuf = Marshal.AllocHGlobal(BufferSize);
				pinHandle = GCHandle.Alloc(outBuf);

				knum = modDllImporter.xwcgCreateBuffer(inTemplateFile, inParamsStr, System.Convert.ToUInt32(BufferSize), outBuf);

				switch (knum) {
					case -2:
						// The checked addition throws OverflowException rather than wrapping if
						// the size passes int.MaxValue.
						BufferSize = checked(BufferSize + 10239);
						break;
					case -1:
						InvalidKey = true;
						break;
					default:
						if (knum > 0) {
							outBytes = new byte[knum];
							Marshal.Copy(outBuf, outBytes, 0, knum);
						}
						break;
				}
				// Both frees run on every pass before the loop test, and by then the bytes have
				// already been copied into a managed array.
				pinHandle.Free();
				Marshal.FreeHGlobal(outBuf);
			} while (!(knum > 0 | InvalidKey));

			if (!InvalidKey & knum > 0) {
				_Return = outBytes;
			} else if (InvalidKey) {
				_Return = null;
			}

			return _Return;
		}

		public string xwcg_DecryptString(string EncryptedStr, string SaltStr)
		{
			string inEncryptedStr = EncryptedStr + "\0";
			string outDecryptedStr;
			string inSaltStr = SaltStr + "\0";

			// The native call writes into a preset output of 255 spaces plus a terminator. On a
			// false return the wrapper gives "".
			outDecryptedStr = Strings.Space(255) + "\0";
			string _Return = "";

			if (modDllImporter.xwcgDecryptString(inEncryptedStr, inSaltStr, ref outDecryptedStr)) {
				_Return = outDecryptedStr;
			}

			return _Return;
		}

		public string xwcg_EncryptString(string PlainStr, string SaltStr)
		{
			string inPlainStr = PlainStr + "\0";
			string outEncryptedStr;
			string inSaltStr = SaltStr + "\0";

			outEncryptedStr = Strings.Space(255) + "\0";
			string _Return = "";

			if (modDllImporter.xwcgEncryptString(inPlainStr, inSaltStr, ref outEncryptedStr)) {
				_Return = outEncryptedStr;
			}

			return _Return;
		}

		#endregion
		#region Segéd

		/// <summary>
		/// Clear and ClearHeaders drop anything already buffered, so only the key bytes and these
		/// headers go out. Content-length is taken from the buffer length, and Close ends the
		/// response after the flush.
		/// </summary>
		public void DownloadKey_BYTE(ref System.Web.UI.Page thePage, byte[] KeyBuffer, string contentType, string fileName)
		{
			System.Web.HttpResponse response = thePage.Response;

			response.Clear();
			response.ClearHeaders();

			response.Charset = "UTF-8";
			response.ContentType = contentType;
			response.AddHeader("cache-control", "must-revalidate, post-check=0, pre-check=0");
			response.AddHeader("content-description", "File Transfer");
			response.AddHeader("content-transfer-encoding", "binary");
			response.AddHeader("expires", "0");
			response.AddHeader("content-length", KeyBuffer.Length.ToString());
			response.AddHeader("content-disposition", "attachment; filename=" + fileName);

			response.BinaryWrite(KeyBuffer);
			response.Flush();
			response.Close();
			response = null;
		}

		/// <summary>
		/// Returns the GUID's 32 hex characters without dashes. A Length below 32 truncates the
		/// result, and a larger Length still returns 32 characters.
		/// </summary>
		public string NewGUID(int Length = 32)
		{
			string _Return = System.Guid.NewGuid().ToString().Replace("-", "");
			if (Length < 32) _Return = _Return.Substring(0, Length);
			return _Return;
		}

		public string KeyToBase64(byte[] KeyBuffer)
		{
			return Convert.ToBase64String(KeyBuffer);
		}

		/// <summary>
		/// Each call registers its script tag under a fresh random 12-character key, so repeated
		/// calls add separate blocks. A scriptType outside the two enum values registers nothing.
		/// </summary>
		public void RegisterScript(ref System.Web.UI.Page thePage, string script, RegScriptTypes scriptType)
		{
			string ScriptText = "<script language='javascript'>";
			ScriptText += script;
			ScriptText += "</script>";

			switch (scriptType) {
				case RegScriptTypes.RegisterClientScriptBlock:
					thePage.RegisterClientScriptBlock(NewGUID(12), ScriptText);
					break;
				case RegScriptTypes.RegisterStartupScript:
					thePage.RegisterStartupScript(NewGUID(12), ScriptText);
					break;
			}
		}

		#endregion
	}
}
