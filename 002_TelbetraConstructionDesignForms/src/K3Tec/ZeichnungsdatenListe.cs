using System;
using System.Collections.Generic;
using Telbetra.Construction.Design.Controls;
using Telbetra.Construction.Design.Shared; 
using Telbetra.Framework.IO;


namespace Telbetra.Construction.Design.Forms.K3Tec
{
    // Serialisierter Datensatz für K3Tec = lst. Darin enthalten: beliebige Zeichnungsdaten aus Canvas-Objekten (z.B. aus Skizzen oder Designfenster) 
    public class ZeichnungsdatenListe : System.Collections.Generic.List<Zeichnungsdaten>
    {
        /// <summary>
        /// GetData writes m_iVersion as the first Int32, but the rest always follows the version 3
        /// layout: blob length, blob bytes and the QUS flag come after the entries every time.
        /// </summary>
        const int m_iCurrentVersion = 3;

        /// <summary>
        /// DeSerialize does not change this field, so data read as version 1 or 2 is written back
        /// as version 3.
        /// </summary>
        private int m_iVersion = 3;

        /// <summary>
        /// Null and an empty array are both written as length 0, and DeSerialize turns length 0
        /// back into null.
        /// </summary>
        private byte[] m_K3TecPosSketchCfgBlob = null; // in der Serialisierung direkt gespeicherter Bytestrom (so, wie der K3Tec-Code mit einem CArchive lesend erzeugt, wenn AKT: Skizze entdimensionieren

        private bool m_bNeedQUSUpdate = false; // muss eine qus.lst transferiert werden? Wird von K3Tec-Code gesetzt (AKT wurde editiert, K3Tec.dll-Funktion im Telbetra+=-Gegenstück gerufen)

        public bool bNeedQUSUpdate
        {
            get { return m_bNeedQUSUpdate; }
            set { m_bNeedQUSUpdate = value; }
        }

		/// <summary>
		/// List&lt;T&gt; does not implement IDisposable, so this runs only when called explicitly.
		/// Entries are disposed before Clear, so no disposed entry stays in the list.
		/// </summary>
		public void Dispose()
		{
			foreach( Zeichnungsdaten ed in this )
				ed.Dispose();
			
			Clear();
		}

		/// <summary>
		/// Only the first entry with the key is removed. Returning right after RemoveAt keeps the
		/// foreach enumerator from throwing on the changed list.
		/// </summary>
		public bool Remove( string psKey )
		{
			int dwIndex = 0;
			foreach( Zeichnungsdaten ed in this )
			{
				if( ed.Key == psKey )
				{
					RemoveAt(dwIndex);
					return true;
				}
				dwIndex++;
			}
			return false;
		}

		/// <summary>
		/// The old entry is removed in every case. A null canvas or an unchanged drawing therefore
		/// leaves the key absent and returns false.
		/// </summary>
		public bool Add( string psKey, Canvas pCanvas )
		{
			Remove( psKey );

			if( pCanvas != null ) // Null will nur den Eintrag löschen
			{
				uint dwChangeFlags = 0;
				byte[] buffer = pCanvas.GetDrawingIfChangedByUser( ref dwChangeFlags );
                bool bStored = false;
                try
                {
                    if (dwChangeFlags > 0 && buffer != null) // Skizzendaten im Canvas sind vorhanden & wurden geändert
                    {
                        Zeichnungsdaten ed = new Zeichnungsdaten(psKey, buffer);
                        Add(ed);
                        // Setting bStored marks the buffer as stored, so the check in
                        // finally only runs for drawings that were added.
                        bStored = true;
                        return true;
                    }
                    return false;
                }
                finally
                {
                    if( bStored && buffer != null) 
                    { // Telbetra skizziert nun intern nie quordinatensystemabhängig, aber xnv-Skizzen sind veraltet
                        // xnv.Serialize runs on a stream over the buffer before iWindowMode_QAS is
                        // tested. The value 1 sets bNeedQUSUpdate; nothing here sets it back to
                        // false.
                        Type fileType = Utilities.Instance.GetFileType(buffer);
                        if (fileType == typeof(xnv))
                        {
                            var xnv = new xnv();
                            var dataStream = ArchiveStream.FromByteArray(buffer);
                            xnv.Serialize(dataStream);
                            if (xnv.iWindowMode_QAS == 1)
                            {
                                bNeedQUSUpdate = true;
                            }
                        }
                        
                    }
                }
			}

			return false;
      
		}

		/// <summary>
		/// Returns false and leaves the canvas untouched when the canvas is null, the key is
		/// missing or the entry holds no data.
		/// </summary>
		public bool Load( string psKey, Canvas pCanvas )
		{
			if( pCanvas != null )
			{
				Zeichnungsdaten ed = GetZeichnungsdaten( psKey );
				if( ed != null && ed.Data != null ) // muss gefunden worden sein und Skizzendaten muessen enthalten sein
				{
					pCanvas.SetDrawingData( ed.Data );
					return true;
				}
			}
			return false;
		}

        // Erzeuge eine Liste aus Zeichnungsdateneinträgen aus einem Byte-Array (serialisierte Struktur), das ev. so von K3Tec mitgebracht wurde oder K3Tec muss es bekommen
        public void DeSerialize(byte[] buffer)
        {
            // Entries are cleared first, so a failed read leaves a partial list. The blob and the
            // QUS flag are not reset here: for version 1 input both keep their previous values,
            // and for version 2 the flag does.
            Clear();
            ArchiveStream dataStream = new ArchiveStream(buffer);

            // Layout is Int32 version (1 to 3), Int32 count, then count entries. From version 2 an
            // Int32 blob length and the blob bytes follow, and from version 3 a Boolean.
            int dwVersion = dataStream.ReadInt32();
            if (dwVersion < 1 || dwVersion > 3)
                throw new K3TecZeichnungsdatenSerializeException();

            int dwCount = dataStream.ReadInt32();
            int dwLoop;
            for( dwLoop = 0; dwLoop < dwCount; dwLoop++ )
            {
                // Every record is read, even one dropped as a duplicate, so the stream stays
                // aligned for the next record. The first entry with a key wins. A count of zero or
                // less reads no entries.
                Zeichnungsdaten ed = new Zeichnungsdaten(ref dataStream);
                if (!this.HasZeichnungsdaten(ed.Key))
                    Add(ed);
                else
                    erfz25.Loggen("ZE-Datensatz: Doppelte Kennung: " + ed.Key);
            }
            if ((dwVersion >= 2))
            {
                int iLen = dataStream.ReadInt32();
                if (iLen > 0)
                    m_K3TecPosSketchCfgBlob = dataStream.ReadBytes(iLen);
                else
                    m_K3TecPosSketchCfgBlob = null;
            }
            if ((dwVersion >= 3))
            {
                m_bNeedQUSUpdate = dataStream.ReadBoolean();
            }
            
        }

        // Serialisiere eine Liste aus Zeichnungsdateneinträgen in ein Byte-Array zur Rückgabe an K3Tec
        public byte[] GetData(out long piUsedBufferLen_out)
        {
            // Set to 0 up front, so a caller gets 0 together with the null returned on any
            // exception.
            piUsedBufferLen_out = 0;
            try
            {
                ArchiveStream dataStream = new ArchiveStream();

                dataStream.WriteInt32(m_iVersion);
                dataStream.WriteInt32(Count);

                foreach (Zeichnungsdaten ed in this)
                    ed.Serialize(ref dataStream);

                // An empty list without a blob writes version 3, count 0, blob length 0 and then
                // the flag.
                int iBlobLen = 0;
                if (m_K3TecPosSketchCfgBlob != null)
                    iBlobLen = m_K3TecPosSketchCfgBlob.Length;
                dataStream.WriteInt32(iBlobLen);
                if (iBlobLen > 0)
                    dataStream.WriteBytes(m_K3TecPosSketchCfgBlob);

                dataStream.WriteBoolean(m_bNeedQUSUpdate);

                // The returned array goes with this length, which is taken from the stream; use
                // only that many bytes.
                piUsedBufferLen_out = dataStream.Length;

                return dataStream.GetBuffer();
            }
            catch
            {
                return null;
            }
        }

        // suche den Zeichnungsdatenblock anhand der Kennung psKey und gib ihn zurück
        public Zeichnungsdaten GetZeichnungsdaten( string psKey )
        {
            // Keys are compared ordinally and case-sensitively. The first match is returned, or
            // null if there is none.
            foreach (Zeichnungsdaten ed in this)
                if (ed.Key == psKey)
                    return ed;

            return null;
        }

        // suche den Zeichnungsdatenblock anhand der Kennung psKey und gib true zurück, wenn er in der Liste vorhanden ist
        public bool HasZeichnungsdaten(string psKey)
        {
            foreach (Zeichnungsdaten ed in this)
                if (ed.Key == psKey)
                    return true;

            return false;
        }

        // mit Utilities.pb.CSketchRecallCfg für POS-Kommunikation K3Tec <-> Telbetra+=
        public void AddPositionSketchCfg(byte[] PosSketchCfgBlob)
        {
            // Stores the array reference without copying it. Null removes the blob, and GetData
            // then writes length 0.
            m_K3TecPosSketchCfgBlob = PosSketchCfgBlob;
        }

        public byte[] GetPositionSketchCfg()
        {
            return m_K3TecPosSketchCfgBlob;
        }

        // entspr. interner PB-Funktion "ports GetLastViewOnPosCfg" - erzeuge aus Daten eines Canvas einen Byte-Buffer zum einfachen Transfer an DLLs aus der K3Tec (z.B. K3Tec.dll, "Aufmass.pb")
        public void CanvasAddPositionSketchCfg(Canvas pCanvas)
        {
            // A null canvas leaves the current blob as it is.
            if (pCanvas != null)
            {
                m_K3TecPosSketchCfgBlob = pCanvas.GetPositionSketchCfgBinary();
            }

        }

        // entspr. interner PB-Funktion "ports SetLastViewOnPosCfg" - erzeuge aus dem gespeicherten Byte-Buffer Canvas-Daten von einem Byte-Buffer, den DLLs aus der K3Tec zurückgegeben haben
        public void CanvasLoadPositionSketchCfg(Canvas pCanvas)
        {
            // Nothing happens when no blob is stored, so the canvas keeps its own configuration.
            if ((pCanvas != null) && (m_K3TecPosSketchCfgBlob != null))
            {
                pCanvas.SetPositionSketchCfgBinary(m_K3TecPosSketchCfgBlob);
            }

        }
        public void AddSashFrameDrawing(short piFeld, byte[] pBlob)
        {
            // The key is "SFD_" plus the field number, so field 3 gives "SFD_3" and -1 gives
            // "SFD_-1". A canvas entry added under the same text is replaced.
            string psKey = "SFD_" + piFeld;
            Remove(psKey);
            // Unlike Add with a canvas, this stores the entry even when pBlob is null.
            Zeichnungsdaten ed = new Zeichnungsdaten(psKey, pBlob);
            Add(ed);
        }

        public byte[] GetSashFrameDrawing(short piFeld)
        {
            string psKey = "SFD_" + piFeld;
            // Returns null both when no entry exists and when the entry holds no data.
            Zeichnungsdaten zdat = GetZeichnungsdaten(psKey);
            if ((zdat != null))
            {
                return zdat.Data;
            }
            return null;
        }

    }
}
