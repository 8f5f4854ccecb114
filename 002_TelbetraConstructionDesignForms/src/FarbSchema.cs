using System;
using Telbetra.Construction.Types;

namespace Telbetra.Construction.Design.Shared.Types
{
    /// <summary>
    /// A colour scheme as one record of the user's file user_Erf_Far_&lt;USER&gt;.ini: the name, then the 30 colours.
    /// </summary>
    public class FarbSchema
    {
        private const int AnzahlFarben = 30;

        public Byte35 sName = new Byte35();
        public Grundfarbe[] tFarbe = new Grundfarbe[AnzahlFarben];

        public FarbSchema()
        {
            for (int i = 0; i < AnzahlFarben; i++)
            {
                tFarbe[i] = new Grundfarbe();
            }
        }

        /// <summary>
        /// Length of a record in bytes.
        /// </summary>
        public int SizeOf()
        {
            int size = sName.SizeOf();
            foreach (Grundfarbe farbe in tFarbe)
            {
                size += farbe.SizeOf();
            }
            return size;
        }

        /// <summary>
        /// Reads the name and the colours from a record.
        /// </summary>
        public void Deserialize(byte[] transformation)
        {
            int offset = 0;
            sName.Deserialize(Teil(transformation, ref offset, sName.SizeOf()));
            foreach (Grundfarbe farbe in tFarbe)
            {
                farbe.Deserialize(Teil(transformation, ref offset, farbe.SizeOf()));
            }
        }

        /// <summary>
        /// The record: the name, then the colours.
        /// </summary>
        public byte[] Serialize()
        {
            System.IO.MemoryStream record = new System.IO.MemoryStream(SizeOf());
            byte[] name = sName.Serialize();
            record.Write(name, 0, name.Length);
            foreach (Grundfarbe farbe in tFarbe)
            {
                byte[] bytes = farbe.Serialize();
                record.Write(bytes, 0, bytes.Length);
            }
            return record.ToArray();
        }

        private static byte[] Teil(byte[] transformation, ref int offset, int length)
        {
            byte[] teil = new byte[length];
            Buffer.BlockCopy(transformation, offset, teil, 0, length);
            offset += length;
            return teil;
        }
    }
}
