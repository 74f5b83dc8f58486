/*
 * Frames byte arrays on a stream so that messages sent back to back can be split apart again. Each
 * message is an 8-byte length from BitConverter followed by the payload. ConcatenationStream
 * creates a new ConcatenationPacket for every Read or Write, so no state carries over between
 * messages.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;

namespace ScreenTransfer
{
    class ConcatenationPacket
    {
        long dataLength;
        byte[] data;

        /// <summary>
        /// Setting Data keeps dataLength in step, so a null payload is encoded as a zero length and
        /// no bytes.
        /// </summary>
        public byte[] Data
        {
            get
            {
                return data;
            }
            set
            {
                data = value;

                if (data != null)
                {
                    dataLength = data.Length;
                }
                else
                {
                    dataLength = 0;
                }
            }
        }

        public void Decode(Stream stream)
        {
            byte[] dataLengthArray = new byte[8];

            int headerRead = 0;
            // Stream.Read may return fewer bytes than asked, so the header is filled in a loop; if
            // the stream ends early, the unread header bytes stay zero.
            while (headerRead < dataLengthArray.Length)
            {
                int n = stream.Read(dataLengthArray, headerRead, dataLengthArray.Length - headerRead);
                if (n <= 0)
                {
                    break;
                }

                headerRead += n;
            }
            // A negative length in the header is treated as an empty payload.
            dataLength = Math.Max(0L, BitConverter.ToInt64(dataLengthArray, 0));

            using (MemoryStream received = new MemoryStream())
            {
                // The payload is read through a buffer of at most 81920 bytes; a length of 100000
                // is read as 81920 and then 18080 bytes.
                byte[] chunk = new byte[(int)Math.Min(dataLength, 81920L)];
                long remaining = dataLength;

                while (remaining > 0)
                {
                    int read = stream.Read(chunk, 0, (int)Math.Min(remaining, (long)chunk.Length));
                    if (read <= 0)
                    {
                        break;
                    }

                    received.Write(chunk, 0, read);
                    remaining -= read;
                }

                data = received.ToArray();
            }

            // If the stream ended before the payload was complete, this records the number of
            // bytes actually received.
            dataLength = data.Length;
        }

        public void Encode(Stream stream)
        {
            byte[] dataLengthArray = BitConverter.GetBytes(dataLength);
            stream.Write(dataLengthArray, 0, dataLengthArray.Length);

            if (data != null)
            {
                stream.Write(data, 0, data.Length);
            }
        }
    }

    class ConcatenationStream
    {
        Stream stream;

        public ConcatenationStream(Stream stream)
        {
            this.stream = stream;
        }

        public byte[] Read()
        {
            ConcatenationPacket packet = new ConcatenationPacket();
            packet.Decode(stream);
            return packet.Data;
        }

        public void Write(byte[] data)
        {
            ConcatenationPacket packet = new ConcatenationPacket();
            packet.Data = data;
            packet.Encode(stream);
        }
    }


}
