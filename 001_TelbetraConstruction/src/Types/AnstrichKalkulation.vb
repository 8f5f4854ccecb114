Imports Telbetra.Framework

Namespace Types

    ''' <summary>
    ''' Kalkulationsdaten des Anstrichs
    ''' Stellt die Daten zum Anstreichen der Fenster bezogen auf Farben bereit
    ''' </summary>
    Public NotInheritable Class AnstrichKalkulation
        Implements ISimpleCloneable(Of AnstrichKalkulation), ITransformable

#Region "Konstanten, Klassenspezifisch"
        ''' <summary>
        ''' Die aktuelle Version fuer die Serialisierung
        ''' Define zur Deklaration und eindeutigen Identifikation der verwendeten Version
        ''' </summary>
        Private Const s_Version As Integer = 1

#End Region

#Region "Konstrukor, Klassenformair"
        ''' <summary>
        ''' A plain instance starts with eLfm and eQm at 0.
        ''' </summary>
        Public Sub New()

            'Nix

        End Sub


        ''' <summary>
        ''' Erstellt einen Anstrich aus dem übergebenen Array
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' Expects the layout Serialize writes: eLfm followed by eQm.
            Me.Deserialize(transformation)
        End Sub
#End Region

#Region "Eigenschaften, Klassenspezifisch"
        ''' <summary>
        ''' Kalkulative Laenge
        ''' </summary>
        Public Property eLfm As Single

        ''' <summary>
        ''' Kalkulative Flaeche
        ''' </summary>
        Public Property eQm As Single

#End Region

#Region "ITransformable Window Member"
        ''' <summary>
        ''' Die aktuelle Version fuer die Serialisierung
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Deserialisiert die Klasse [Transformation nach Objekt]
        ''' </summary>
        ''' <param name="transformation">Quellbytes</param>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Read order must match the write order in Serialize, eLfm first and then eQm. The
            ' bytes hold no version number, so reordering or adding a field makes bytes written
            ' earlier read into the wrong members.
            Dim archieve As New Framework.IO.ArchiveStream(transformation)
            Try
                Utility.Deserialize(archieve, Me.eLfm)
                Utility.Deserialize(archieve, Me.eQm)
            Finally
                ' Runs even when a read fails, so the stream is closed before the exception leaves
                ' this method.
                archieve.Flush()
                archieve.Close()
            End Try 'archieve
        End Sub
#End Region

#Region "ISimpleCloneable Window Member"
        Public Function Clone() As AnstrichKalkulation Implements ISimpleCloneable(Of AnstrichKalkulation).Clone
            Return New AnstrichKalkulation With {.eLfm = Me.eLfm, .eQm = Me.eQm}
        End Function
#End Region

#Region "ITransformable Window Member"
        ''' <summary>
        ''' Liefert die Laenge des Byte-Arrays fuer die Serialisierung
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 + _
                Utility.SizeOf(Me.eLfm) + _
                Utility.SizeOf(Me.eQm)
        End Function

        ''' <summary>
        ''' Serialisiert die Klasse [Objekt nach Transformation]
        ''' </summary>
        ''' <returns>Transformiertes Array</returns>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The buffer is sized from SizeOf, so every field written below must also be counted
            ' there.
            Dim ptrArchive As New Framework.IO.ArchiveStream(Me.SizeOf)
            Dim result() As Byte = Nothing

            Try
                ptrArchive.WriteBytes(Utility.Serialize(Me.eLfm))
                ptrArchive.WriteBytes(Utility.Serialize(Me.eQm))

                ' result stays Nothing unless both writes succeed; on an exception nothing is
                ' returned and the stream is still closed.
                result = ptrArchive.ToArray()
            Finally
                ptrArchive.Flush()
                ptrArchive.Close()
            End Try 'ptrArchive

            Return result
        End Function
#End Region
    End Class
End Namespace
