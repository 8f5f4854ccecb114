Imports System.IO
Imports System.Text
Imports Telbetra.Construction
Imports Telbetra.Construction.Types
Imports Xunit

Namespace Kernel

    ''' <summary>
    ''' Die Satzdateien über Dec60g (BtrCreate, BtrOpen, BTRCALL): Suchen, Weiterlesen und Ändern
    ''' über den Schlüssel.
    ''' </summary>
    ' The kernel keeps its state in module globals, so these classes never run in parallel.
    <Collection("Kernel globals")>
    Public Class RecordEngineTests

        ''' <summary>
        ''' A record is the key followed by the data, as ASCII; in this file a 4-character key and 8
        ''' characters of data, 12 bytes.
        ''' </summary>
        Private Shared Function Satz(ByVal psSchluessel As String, ByVal psDaten As String) As Byte()
            Return Encoding.ASCII.GetBytes(psSchluessel & psDaten)
        End Function

        ''' <summary>
        ''' lLaenge goes in as the 256-byte buffer size, and the 12-character results asserted below
        ''' rely on the call handing back the record's real length; on a nonzero status an empty
        ''' string is returned.
        ''' </summary>
        Private Shared Function Lesen(ByVal piOp As Integer, ByVal pyBlock() As Byte, ByVal psSchluessel As String, ByRef piStatus As Short) As String
            Dim yDaten(255) As Byte
            Dim lLaenge As Integer = yDaten.Length
            Dim yKey() As Byte = Encoding.ASCII.GetBytes(psSchluessel)
            piStatus = Dec60g.BTRCALL(piOp, pyBlock, yDaten, lLaenge, yKey, yKey.Length, 0)
            If piStatus <> 0 Then Return String.Empty
            Return Encoding.ASCII.GetString(yDaten, 0, lLaenge)
        End Function

        <Fact>
        Public Sub FindetWeiterliestUndAendertUeberDenSchluessel()
            ' A unique name in the temp folder keeps runs apart.
            Dim sDatei As String = Path.Combine(Path.GetTempPath(), "kern_" & Guid.NewGuid().ToString("N") & ".DAT_U")
            Dim tCreate As New BtrieveCreate()
            tCreate.recordlength = 12
            tCreate.pagesize = 4096
            ' There is one index over bytes 1 to 4, so the first four characters are the key and
            ' the record length is 12.
            tCreate.numberofindex = 1
            tCreate.keys1.keyposition = 1
            tCreate.keys1.keylength = 4
            Dim yLayout() As Byte = tCreate.Serialize()
            Dim yBlock(127) As Byte
            Assert.Equal(0S, Dec60g.BtrCreate(yBlock, yLayout, yLayout.Length, sDatei))
            Assert.Equal(0S, Dec60g.BtrOpen(yBlock, sDatei))

            ' The records go in with keys 3, 1, 2, out of order, so the reads below show the order
            ' of the key and not the order of insertion.
            For Each sSatz As String In {"0003CCCCCCCC", "0001AAAAAAAA", "0002BBBBBBBB"}
                Dim y() As Byte = Satz(sSatz.Substring(0, 4), sSatz.Substring(4))
                Dim yKey(3) As Byte
                Assert.Equal(0S, Dec60g.BTRCALL(2, yBlock, y, y.Length, yKey, 4, 0))
            Next

            Dim iStatus As Short
            ' Operation 5 finds by the exact key; operation 6 then returns the record after it in
            ' key order, 0003 after 0002.
            Assert.Equal("0002BBBBBBBB", Lesen(5, yBlock, "0002", iStatus))
            Assert.Equal("0003CCCCCCCC", Lesen(6, yBlock, "0002", iStatus))
            ' 0003 is the last key, so one more next read returns status 9; a find on key 0009,
            ' which was never written, returns status 4.
            Lesen(6, yBlock, "0003", iStatus)
            Assert.Equal(9S, iStatus)
            Lesen(5, yBlock, "0009", iStatus)
            Assert.Equal(4S, iStatus)

            ' Operation 3 changes the record the block is positioned on, so 0001 is found first;
            ' the new record keeps the same key.
            Lesen(5, yBlock, "0001", iStatus)
            Dim yNeu() As Byte = Satz("0001", "XXXXXXXX")
            Dim yKeyNeu() As Byte = Encoding.ASCII.GetBytes("0001")
            Assert.Equal(0S, Dec60g.BTRCALL(3, yBlock, yNeu, yNeu.Length, yKeyNeu, 4, 0))
            Assert.Equal("0001XXXXXXXX", Lesen(5, yBlock, "0001", iStatus))

            ' Operation 1 closes the file; it must be closed before it can be deleted.
            Dec60g.BTRCALL(1, yBlock, Nothing, 0, Nothing, 0, 0)
            File.Delete(sDatei)
        End Sub

    End Class

End Namespace
