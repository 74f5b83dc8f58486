/*
 * Groups byte arrays into numbered sets so a receiver can hand back a set once enough of its
 * pieces have arrived. The sender gives every piece of one call the same set id from a shared
 * counter and the same millisecond timestamp, plus its index and the set size. InterleavingPacket
 * turns a piece into bytes and back. The receiver decodes incoming bytes and files them by set id.
 * PopPackets returns the first set, in key order, whose received fraction exceeds the code rate,
 * and removes it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;

namespace ScreenTransfer
{
    class InterleavingPacket
    {
        long packetTimestamp;
        long packetSetId;
        int packetCount;
        int packetId;
        byte[] packetData;

        public long PacketSetId
        {
            get { return packetSetId; }
            set { packetSetId = value; }
        }

        public int PacketCount
        {
            get { return packetCount; }
            set { packetCount = value; }
        }

        public int PacketId
        {
            get { return packetId; }
        }

        public byte[] PacketData
        {
            get { return packetData; }
            set { packetData = value; }
        }

        public InterleavingPacket()
        {
        }
        
        public InterleavingPacket(long timestamp, long setId, int setCount, int id)
        {
            packetTimestamp = timestamp;
            packetSetId = setId;
            packetCount = setCount;
            packetId = id;
        }

        /// <summary>
        /// Layout: set id and timestamp as 8-byte integers, then id and count as 4-byte integers,
        /// all little-endian from BinaryWriter, then the raw payload with no length prefix, giving
        /// a 24-byte header.
        /// </summary>
        public byte[] Encode()
        {
            MemoryStream stream = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(stream);

            writer.Write(packetSetId);
            writer.Write(packetTimestamp);
            writer.Write(packetId);
            writer.Write(packetCount);
            writer.Write(packetData);

            writer.Flush();
            stream.Flush();

            return stream.ToArray();
        }

        public void Decode(byte[] bytes)
        {
            MemoryStream stream = new MemoryStream(bytes);
            BinaryReader reader = new BinaryReader(stream);
            packetSetId = reader.ReadInt64();
            packetTimestamp = reader.ReadInt64();
            packetId = reader.ReadInt32();
            packetCount = reader.ReadInt32();
            // Because there is no payload length field, every byte after the header is taken as
            // data.
            packetData = reader.ReadBytes((int)(reader.BaseStream.Length - reader.BaseStream.Position));
        }
    }

    class InterleavingQueueReceiver
    {
        /// <summary>
        /// Threshold for received count divided by PacketCount; the parameterless constructor
        /// leaves it at 0.
        /// </summary>
        float codeRate;

        SortedList<long, Queue<InterleavingPacket>> packetSets;

        public InterleavingQueueReceiver()
        {
            packetSets = new SortedList<long, Queue<InterleavingPacket>>();
        }

        public InterleavingQueueReceiver(float eccRate)
            : this()
        {
            codeRate = eccRate;
        }

        static long GetTime()
        {
            return DateTime.Now.Ticks / TimeSpan.TicksPerMillisecond;
        }

        /// <summary>
        /// Returns at most one set per call, or null when none qualifies. Removing the set inside
        /// the foreach works because the method returns at once, before enumeration continues.
        /// </summary>
        public byte[][] PopPackets()
        {
            foreach (long id in packetSets.Keys)
            {
                Queue<InterleavingPacket> queue = packetSets[id];
                float pc = packetSets[id].Peek().PacketCount;
                float rc = packetSets[id].Count;
                // Example: with codeRate 0.5 and a set of 4, two received packets give 0.5 and the
                // set waits; three give 0.75 and it is returned.
                float ecc = rc / pc;


                if (ecc > codeRate)
                {
                    // Sorting by PacketId restores the sender's order whatever the arrival order.
                    // Missing ids leave no gaps, so the array can be shorter than PacketCount.
                    InterleavingPacket[] packets = queue.OrderBy(p => p.PacketId).ToArray();
                    byte[][] data = new byte[packets.Length][];
                    for (int i = 0; i < packets.Length; ++i)
                    {
                        data[i] = packets[i].PacketData;
                    }

                    packetSets.Remove(id);
                    return data;
                }
            }

            return null;
        }

        public void PushPacket(byte[] receivedPacket)
        {
            InterleavingPacket packet = new InterleavingPacket();
            packet.Decode(receivedPacket);

            Queue<InterleavingPacket> queue = null;
            // The first packet of a set creates its queue. Repeated packets are queued again and
            // raise the received fraction.
            if (!packetSets.TryGetValue(packet.PacketSetId, out queue))
            {
                queue = new Queue<InterleavingPacket>();
                packetSets.Add(packet.PacketSetId, queue);
            }
            
            queue.Enqueue(packet);
        }
    }


    class InterleavingQueueSender
    {
        /// <summary>
        /// Static, so every sender shares one counter and set ids stay unique across senders.
        /// </summary>
        static long nextPacketSetId;

        SortedList<long, Queue<InterleavingPacket>> packetSets;

        public InterleavingQueueSender()
        {
            packetSets = new SortedList<long, Queue<InterleavingPacket>>();
        }

        static long GetTime()
        {
            return DateTime.Now.Ticks/TimeSpan.TicksPerMillisecond;
        }
        
        public byte[] PopPacket()
        {
            return null;
        }

        public void PushPackets(byte[][] packetsToSend)
        {
            long timestamp = GetTime();
            Queue<InterleavingPacket> queue = new Queue<InterleavingPacket>(packetsToSend.Length);
            for (int i = 0; i < packetsToSend.Length; ++i)
            {
                // Each piece takes its array index as PacketId and the array length as
                // PacketCount.
                InterleavingPacket packet = new InterleavingPacket(timestamp, nextPacketSetId, packetsToSend.Length, i);
                packet.PacketData = packetsToSend[i];
                queue.Enqueue(packet);
            }

            // Ids come from the shared counter, which no constructor resets, so each key is new.
            packetSets.Add(nextPacketSetId, queue);

            nextPacketSetId++;
        }
    }
}
