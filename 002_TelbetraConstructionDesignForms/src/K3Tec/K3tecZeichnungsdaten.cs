/*
 * Stores a key string and a raw byte buffer and moves them to and from an ArchiveStream. Serialize
 * writes a version number, the key, the buffer length and then the bytes. DeSerialize reads the
 * same fields in the same order and throws K3TecZeichnungsdatenSerializeException when the version
 * differs. Disposing drops the buffer reference.
 */
using System;
using Telbetra.Framework.IO;
using Telbetra.Framework;

namespace Telbetra.Construction.Design.Forms.K3Tec
{
    public class K3TecZeichnungsdatenSerializeException : Exception
    {
        public K3TecZeichnungsdatenSerializeException()
            : base("K3TecZeichnungsdatenSerializeException")
        {
        }
    }

    public class Zeichnungsdaten : Disposable
    {
        byte[] m_K3TecBlob = null;
        /// <summary>
        /// Written first by Serialize and checked first by DeSerialize. Field initializers run
        /// before the stream constructor's body, so that check compares against 1.
        /// </summary>
        int m_iVersion = 1; // Version für Serializierung
        string m_sKey = string.Empty;

        public Zeichnungsdaten(string psKey, byte[] pBuffer)
        {
            this.m_sKey = psKey;
            this.m_K3TecBlob = pBuffer;
        }

        public Zeichnungsdaten(ref ArchiveStream stream)
        {
            DeSerialize(stream);
        }

        ~Zeichnungsdaten()
        {
            base.Dispose(false);
        }

        public void Serialize(ref ArchiveStream stream)
        {
            Int32 lBlobSize = 0;

            if (this.m_K3TecBlob != null)
                lBlobSize = this.m_K3TecBlob.Length;

            stream.WriteInt32(this.m_iVersion);
            stream.WriteString(this.m_sKey);
            // A null buffer and an empty buffer are both written as length 0 with no bytes after
            // it. Reading that back into a new object leaves Data null.
            stream.WriteInt32(lBlobSize);

            if (lBlobSize > 0)
                stream.WriteBytes(this.m_K3TecBlob);
        }

        public void DeSerialize(ArchiveStream stream)
        {
            Int32 lBlobSize = 0;

            if (stream.ReadInt32() != this.m_iVersion)
                throw new K3TecZeichnungsdatenSerializeException();

            this.m_sKey = stream.ReadString();

            lBlobSize = stream.ReadInt32();
            if (lBlobSize > 0)
                this.m_K3TecBlob = stream.ReadBytes(lBlobSize);
        }

        public string Key { get { return this.m_sKey; } set { this.m_sKey = value; } }
        public byte[] Data { get { return this.m_K3TecBlob; } }
        public long Length
        {
            get
            {
                if (this.m_K3TecBlob != null && this.m_K3TecBlob.Length > 0)
                    return this.m_K3TecBlob.Length;
                return 0;
            }
        }


        protected override void OnDispose(bool disposing)
        {
            // When called from the finalizer (disposing false), the buffer reference is left
            // unchanged.
            if (disposing)
                this.m_K3TecBlob = null;
        }
    } // class Zeichnungsdaten
}
