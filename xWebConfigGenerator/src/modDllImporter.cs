/*
 * Declares three stdcall entry points of a native library that is loaded from a fixed absolute
 * path. cls_Helpers calls them directly. The encrypt and decrypt functions return a bool success
 * flag and write their result back through a ref string. The buffer function fills a
 * caller-allocated pointer and returns a status or byte count, which xwcg_GetKeyBuffer interprets.
 */
using System;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic;

namespace xWebConfigGenerator
{
	internal static class modDllImporter
	{
		private const string _xwcgDllFilename = "C:\\xwcg\\xwcg.dll";
		private const string _xwcgCreateBufferFuncName = "xwcgCreateBuffer";
		private const string _xwcgEncryptStringFuncName = "xwcgEncryptString";
		private const string _xwcgDecryptStringFuncName = "xwcgDecryptString";

		[DllImport(_xwcgDllFilename, EntryPoint = _xwcgCreateBufferFuncName, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
		public static extern int xwcgCreateBuffer(string inTemplateFile, string inParamsStr, uint inBufSize, IntPtr outBuf);

		[DllImport(_xwcgDllFilename, EntryPoint = _xwcgEncryptStringFuncName, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
		public static extern bool xwcgEncryptString(string inPlainStr, string inSaltStr, ref string outEncryptedStr);

		[DllImport(_xwcgDllFilename, EntryPoint = _xwcgDecryptStringFuncName, SetLastError = true, CallingConvention = CallingConvention.StdCall)]
		public static extern bool xwcgDecryptString(string inEncryptedStr, string inSaltStr, ref string outDecryptedStr);
	}

}
