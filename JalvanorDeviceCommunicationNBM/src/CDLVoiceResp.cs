/*
 * Turns a voice reply, made of a decimal byte count and hex-encoded bytes, into a memory stream
 * holding a 44-byte header followed by the decoded bytes. Parse decodes the bytes, writes the
 * header and the data through a BinaryWriter, and rewinds the stream. VoiceStream and
 * SuccessfullyParsed run Parse lazily.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Globalization;

namespace Jalvanor.DeviceCommunication.NBM
{
    public class CDLVoiceResp : CResponse
    {
        MemoryStream m_VoiceStream;

        public CDLVoiceResp(ResponseHandlerDelegate ResponseHandler, CCommand Cmd)
            : base(ResponseHandler, Cmd)
        {
        }

        private void Parse()
        {
            if (m_fParsed)
                return;

            byte[] ByteVoiceSequence;

            try
            {
                string s;

                // Carriage returns and spaces are removed everywhere, so hex pairs may be broken
                // up by them. The first comma separates the count from the hex text.
                String strParse = m_strResp.Replace('\r', ' ');
                strParse = strParse.Replace(" ", string.Empty);

                int idxComma = strParse.IndexOf(',');
                if (idxComma == -1)
                {
                    ParseErrorHandler();
                    return;
                }

                s = strParse.Substring(0, idxComma);
                strParse = strParse.Remove(0, idxComma + 1);

                int length = Int32.Parse(s);

                // Each byte needs two hex digits, and any extra characters are ignored. A negative
                // count passes this check but makes the array allocation throw, which the catch
                // reports.
                if (strParse.Length < length * 2)
                {
                    ParseErrorHandler();
                    return;
                }

                ByteVoiceSequence = new byte[length];

                int indT = 0;
                for (int ind = 0; ind < length; ind++)
                {
                    s = strParse.Substring(indT, 2);
                    indT += 2;

                    uint dUint = UInt32.Parse(s, NumberStyles.HexNumber);

                    // Flips the top bit of each byte, so hex 85 becomes 0x05 and hex 05 becomes
                    // 0x85.
                    dUint ^= 0x80;

                    ByteVoiceSequence[ind] = (Byte)(dUint & 0xff);
                }
            }
            catch
            {
                ParseErrorHandler();
                return;
            }

            // Capacity covers the 44 header bytes plus the data. The writer is left undisposed
            // because disposing a BinaryWriter also closes the stream under it.
            m_VoiceStream = new MemoryStream(ByteVoiceSequence.Length + 100);

            BinaryWriter wr = new BinaryWriter(m_VoiceStream);

            wr.Write(new byte[4] { 0x52, 0x49, 0x46, 0x46 });
            // Header fields are written little-endian: total size 36 plus the data length, then a
            // 16-byte format block with code 1, one channel, 8000 for both rate fields, block size
            // 1 and 8 bits per sample, and finally the data length.
            wr.Write((UInt32)(36 + ByteVoiceSequence.Length));
            wr.Write(new byte[4] { 0x57, 0x41, 0x56, 0x45 });

            wr.Write(new byte[4] { 0x66, 0x6D, 0x74, 0x20 });
            wr.Write((UInt32)16);
            wr.Write((UInt16)1);
            wr.Write((UInt16)1);

            wr.Write((UInt32)8000);
            wr.Write((UInt32)8000);

            wr.Write((UInt16)1);
            wr.Write((UInt16)8);

            wr.Write(new byte[4] { 0x64, 0x61, 0x74, 0x61 });
            wr.Write((UInt32)ByteVoiceSequence.Length);

            wr.Write(ByteVoiceSequence);

            // Rewinds the stream so readers start at the header.
            m_VoiceStream.Seek(0, SeekOrigin.Begin);

            m_fParsed = true;
        }

        #region properties

        public Boolean SuccessfullyParsed
        {
            get
            {
                Parse();
                return m_fParsed;
            }
        }

        public Boolean IsVoiceCorrupt
        {
            get { return ((m_strResp.Trim()).EndsWith("\r408")); }
        }

        public MemoryStream VoiceStream
        {
            get
            {
                Parse();
                return m_VoiceStream;
            }
        }
        #endregion
    }

}
