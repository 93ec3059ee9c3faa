/*
 * Decodes a screenshot reply written as hexadecimal text into bytes and exposes them as a
 * MemoryStream. The stream is built once, on the first access to BitmapStream.
 */
using System;
using System.Collections;
using System.IO;
using System.Globalization;

namespace Jalvanor.DeviceCommunication.NBM
{
	public class CScreenshotResp : CResponse
	{
		//---------------------------------------------------------------------
		// constructor
		//---------------------------------------------------------------------
		public CScreenshotResp( ResponseHandlerDelegate ResponseHandler, CCommand Cmd ) : base( ResponseHandler,Cmd )
		{
		}

		//---------------------------------------------------------------------
		// private methods
		//---------------------------------------------------------------------
		private void Parse()
		{
			if(m_fParsed )
				return;
			
			// save in arraylist instead of string
			ArrayList arImage = new ArrayList(11000);
			string s;
			string str = m_strResp;

			// delete carriage return, spaces
			str = str.Replace('\r',' ');
			// After carriage returns and spaces are removed, the text must be exactly 20604 or
			// 2172 characters, which is 10302 or 1086 bytes. Line feeds are not removed and count
			// toward the length.
			str	= str.Replace(" ", "");

			int nLength = str.Length;
			if(nLength!=20604 && nLength!=2172)
			{
				ParseErrorHandler();
				return;
			}
			// Each pair of characters is one byte, so "3F" gives 63. The first pair that fails
			// aborts the parse and leaves no stream.
			for(int i=0; i<nLength; i += 2)
			{
				try
				{
					s	= str.Substring(i,2);
					arImage.Add(Byte.Parse( s, NumberStyles.HexNumber ));
				}
				catch
				{
					ParseErrorHandler();
					return;
				}
			}
			// The initial capacity of 11000 holds either accepted size.
			m_BitmapStream = new MemoryStream(11000);
			m_BitmapStream.Write((byte[])arImage.ToArray(typeof(byte)), 0, arImage.Count);
			// Rewound so that readers get the bitmap from its start.
			m_BitmapStream.Position = 0;
			m_fParsed = true;
		}

		public MemoryStream BitmapStream
		{
			get
			{
				// Null while the reply does not parse, and each such read runs Parse again.
				Parse();
				return this.m_BitmapStream;
			}
		}

		private MemoryStream m_BitmapStream;
	}
}
