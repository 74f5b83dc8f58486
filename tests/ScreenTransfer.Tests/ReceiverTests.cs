using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Xunit;

namespace ScreenTransfer.Tests
{
    [Collection("Screen")]
    public class ReceiverTests : IDisposable
    {
        private readonly TestSender mSender = new TestSender(false);
        private readonly BlockingCollection<string> mEvents = new BlockingCollection<string>();
        private readonly ConcurrentDictionary<int, byte[]> mData = new ConcurrentDictionary<int, byte[]>();
        private readonly string mFolder = Path.Combine(Path.GetTempPath(), "screentransfer-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        private readonly Random mRandom = new Random(5);
        private ScreenDataReceiver mReceiver;

        public ReceiverTests()
        {
            mReceiver = NewReceiver();
            mReceiver.Start(new Common.Connection("127.0.0.1", Common.GetUdpClient("127.0.0.1", true, false, false)));
        }

        public void Dispose()
        {
            mReceiver.Stop();
            mReceiver.StopRecord();
            mSender.Dispose();
            if (Directory.Exists(mFolder))
            {
                Directory.Delete(mFolder, true);
            }
        }

        private ScreenDataReceiver NewReceiver()
        {
            ScreenDataReceiver receiver = new ScreenDataReceiver();
            receiver.DataReceived += (sequence, data, count) =>
            {
                mData[sequence] = data.Take(count).ToArray();
                mEvents.Add("data " + sequence);
            };
            receiver.DataCorrupted += () => mEvents.Add("corrupted");
            receiver.DataStreamActivated += () => mEvents.Add("activated");
            return receiver;
        }

        private byte[] Data(int aLength)
        {
            byte[] data = new byte[aLength];
            mRandom.NextBytes(data);
            return data;
        }

        /// <summary>The events that come within aMilliseconds of quiet.</summary>
        private List<string> Events(int aMilliseconds = 500)
        {
            List<string> events = new List<string>();
            string e;
            while (mEvents.TryTake(out e, aMilliseconds))
            {
                events.Add(e);
            }
            return events;
        }

        [Fact]
        public void LostPacketsWithinTheParityAreRebuiltAndAGapIsCorruption()
        {
            byte[] first = Data(20000);
            List<byte[]> packets = mSender.Packets(0, first, 10);
            Assert.Equal(17, packets.Count);
            packets.RemoveAt(3);
            mSender.Send(packets);
            Assert.Equal(new[] { "activated", "data 0" }, Events());
            Assert.Equal(first, mData[0]);

            // Three lost packets of fifteen are past two parity packets: sequence 1 is lost.
            packets = mSender.Packets(1, Data(20000), 10);
            packets.RemoveRange(0, 3);
            mSender.Send(packets);
            byte[] third = Data(3000);
            mSender.Send(mSender.Packets(2, third, 10));

            Assert.Equal(new[] { "corrupted", "data 2" }, Events());
            Assert.Equal(third, mData[2]);
        }

        [Fact]
        public void SequenceRules()
        {
            byte[] data = Data(3000);
            mSender.Send(mSender.Packets(20, data, 10));
            Assert.Equal(new[] { "activated", "data 20" }, Events());

            // A sequence already decoded is not delivered again.
            mSender.Send(mSender.Packets(20, data, 10));
            // Gaps in the unreliable (negative) sequences are no corruption.
            mSender.Send(mSender.Packets(-100, data, 10));
            mSender.Send(mSender.Packets(-90, data, 10));
            Assert.Equal(new[] { "data -100", "data -90" }, Events());

            // A reliable sequence more than eight below the last one starts a new stream.
            mSender.Send(mSender.Packets(11, data, 10));
            Assert.Equal(new[] { "activated", "data 11" }, Events());
        }

        [Fact]
        public void RecordsToAFileAndPlaysItBack()
        {
            mReceiver.StartRecord(mFolder);
            byte[] first = Data(5000), second = Data(200);
            mSender.Send(mSender.Packets(0, first, 10));
            Thread.Sleep(200);
            mSender.Send(mSender.Packets(1, second, 10));
            Assert.Equal(new[] { "activated", "data 0", "data 1" }, Events());
            mReceiver.Stop();
            mReceiver.StopRecord();
            mData.Clear();

            string file = Directory.GetFiles(mFolder, "*.record").Single();
            mReceiver = NewReceiver();
            mReceiver.Start(file);

            Assert.Equal(new[] { "activated", "data 0", "data 1" }, Events(1000));
            Assert.Equal(first, mData[0]);
            Assert.Equal(second, mData[1]);
        }
    }
}
